using System;

namespace Obtaza.SageLine50
{
    /// <summary>Late-bound access to the fields and lines of SDO objects.</summary>
    public static class SDOHelper
    {
        public static void Write(object sdoObject, string fieldName, object value)
        {
            ((dynamic)sdoObject).Fields.Item(fieldName).Value = value;
        }

        public static object Read(object sdoObject, string fieldName)
        {
            return ((dynamic)sdoObject).Fields.Item(fieldName).Value;
        }

        /// <summary>Adds an empty line to a collection of lines (such as TransactionPost.Items) and returns it.</summary>
        public static object Add(object items)
        {
            return ((dynamic)items).Add();
        }
    }
}
