/*
 * A plain typed list of TraderAccount; the constructor only starts it empty.
 */
using System.Collections.Generic;

using Obtaza.SageLink;
using Obtaza.Data;

namespace Obtaza.PrideLia.SageLink
{
    public class TraderAccounts : List<TraderAccount>
    {
        public TraderAccounts()
            : base()
        {
            
        }
    }
}
