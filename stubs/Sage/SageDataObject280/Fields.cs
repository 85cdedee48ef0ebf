// Stands in for the SDO COM library of Sage 50 Accounts v28 (SageDataObject280): the named fields of a
// data object, reached as Fields.Item(name).Value or Fields[name].Value (names in any case).
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace SageDataObject280
{
    /// <summary>One field of a data object.</summary>
    public class Field
    {
        public object Value { get; set; }
    }

    /// <summary>The fields of a data object, by name.</summary>
    public class Fields
    {
        private readonly Dictionary<string, Field> _fields = new Dictionary<string, Field>(StringComparer.OrdinalIgnoreCase);

        internal Fields(IEnumerable<string> names)
        {
            foreach (string name in names)
                _fields[name] = new Field();
        }

        [IndexerName("FieldByName")]
        public Field this[object index]
        {
            get { return Item(ref index); }
        }

        public Field Item(object index)
        {
            return Item(ref index);
        }

        public Field Item(ref object index)
        {
            Field field;
            if (!_fields.TryGetValue(Convert.ToString(index), out field))
                throw new ArgumentException(string.Format("No field named {0}.", index), "index");
            return field;
        }

        /// <summary>The value of the named field as trimmed text ("" for none).</summary>
        internal string Text(string name)
        {
            return Convert.ToString(Item(name).Value).Trim();
        }
    }
}
