using Obtaza.PrideLia;
using Obtaza.PrideLia.Retail.PersistentObjects;

namespace Obtaza.PrideLia.Retail.SageLink
{
    /// <summary>
    /// This class holds no fields or members beyond a constructor that performs no work.
    /// </summary>
    public class ComponentManager
    {
        /// <summary>
        /// Creates a new instance of the ComponentManager class
        /// </summary>
        public ComponentManager()
        {

        }
    }
}
