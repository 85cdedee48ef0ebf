/*
 * A list of SageDepartment entries with a lookup from reference to display name, plus a helper
 * that reads named fields by reflection.
 */
using System.Collections.Generic;
using System.Reflection;

namespace Obtaza.PrideLia.COVelmeria
{
    /// <summary>
    /// Generic departmentlist.
    /// </summary>
    public class SageDepartments : List<SageDepartment>
    {
        /// <summary>
        /// Reads the Fields property of any object by late binding, casts it to
        /// SageDataObject280.Fields and returns the Value of the item named fname.
        /// </summary>
        public static object Read(object oObject, string fname)
		{
			object vNameObj = fname;
			return ((SageDataObject280.Fields)oObject.GetType().InvokeMember("Fields", BindingFlags.GetProperty, null, oObject, null)).Item(ref vNameObj).Value;
        }

        /// <summary>
        /// Returns the department display name
        /// </summary>
        /// <param name="department"></param>
        /// <returns></returns>
        public string GetDepartmentName(string department)
        {
            // Linear search where the first match wins; an unknown reference gives an empty
            // string.
            foreach (SageDepartment sda in this)
            {
                if (sda.Reference == department) { return sda.DisplayName; }
            }

            return string.Empty;
        } 
    }
}
