/*
 * A single stored caption for one control within a container.
 */
using Obtaza.PrideLia.PersistentObjects;

namespace Obtaza.PrideLia.BusinessObjects
{
    public class SysUILabel : PersistentSysUILabel
    {
        public SysUILabel()
        { }
    }
}
