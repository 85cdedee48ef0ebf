/*
 * Exposes the retail module's icons as static read-only properties, each returning one named entry
 * of the resource class: the connect icon, the cash book icon and the cash book enquiry icon.
 */
using System.Drawing;

namespace Obtaza.PrideLia.Resources
{
    public class RetailIcons
    {
        public static Icon RetailConnect
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_RetailConnect;
            }
        }
        /// <summary>
        /// Gets the Cash book icon
        /// </summary>
        public static Icon CashBook
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_CashBook;
            }
        }

        /// <summary>
        /// Gets the Cash book Enquiry icon
        /// </summary>
        public static Icon CashBookEnquiry
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_CashBook_Enquiry;
            }
        }


    }
}
