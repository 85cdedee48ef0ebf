/*
 * Exposes the two franchise-module icons as static read-only properties, each returning one named
 * entry of the project's Properties.Resources class.
 */
using System.Drawing;

namespace Obtaza.PrideLia.Resources
{
    public class FranchiseIcons
    {
        public static Icon FrinchiseConnect
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_FranchiseConnect;
            }
        }
        public static Icon Invoice
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Invoice;
            }
        }
    }
}
