/*
 * A plain typed list of SageBankAccount; the constructor only starts it empty.
 */
using System.Collections.Generic;

using Obtaza.SageLink;
using Obtaza.Data;

namespace Obtaza.PrideLia.SageLink
{
    public class SageBankAccounts : List<SageBankAccount>
    {
        public SageBankAccounts()
            :base()
        {
            
        }
    }
}
