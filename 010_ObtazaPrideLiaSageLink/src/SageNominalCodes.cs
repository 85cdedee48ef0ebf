/*
 * Holds NominalCodeRecord items in a plain list. The two constants give the field names that a
 * nominal code and its description go by.
 */
using System.Collections.Generic;

using Obtaza.SageLink;
using Obtaza.SageLink.Base;

using Obtaza.SageLink.ObjectStore;
using Obtaza.SageLink.ObjectStore.NominalLedger;

using Obtaza.Data;

using Obtaza.Diagnostics;
using Obtaza.Diagnostics.Logging;

namespace Obtaza.PrideLia.SageLink
{
    public class SageNominalCodes : List<NominalCodeRecord>
    {
        /// <summary>
        /// The names differ from the wording here: the code is read from "Reference" and the
        /// description from "Name".
        /// </summary>
        public const string FIELD_NominalCode = "Reference";
        public const string FIELD_NominalDescription = "Name";
        public SageNominalCodes()
            : base()
        {
           
        }
    }
}
