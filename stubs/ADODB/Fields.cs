// Stand-in for ADO's Fields and Field: the columns of a disconnected recordset; a field's Value
// reads and writes the recordset's current row.
using System;
using System.Collections;
using System.Collections.Generic;

namespace ADODB
{
    public class Field
    {
        private readonly Recordset _recordset;

        internal Field(Recordset recordset, int ordinal, string name, DataTypeEnum type, int definedSize)
        {
            _recordset = recordset;
            Ordinal = ordinal;
            Name = name;
            Type = type;
            DefinedSize = definedSize;
        }

        internal int Ordinal { get; }
        public string Name { get; }
        public DataTypeEnum Type { get; }
        public int DefinedSize { get; }

        public object Value
        {
            get { return _recordset.GetValue(Ordinal); }
            set { _recordset.SetValue(Ordinal, Convert(value)); }
        }

        /// <summary>The length of the value: characters for text, bytes for binary, 0 for Null.</summary>
        public int ActualSize
        {
            get
            {
                object value = Value;
                if (value == null || value is DBNull)
                    return 0;
                if (value is byte[])
                    return ((byte[])value).Length;
                if (value is string)
                    return ((string)value).Length;
                if (value is bool || value is short)
                    return 2;
                if (value is byte)
                    return 1;
                if (value is int || value is float)
                    return 4;
                if (value is decimal)
                    return 16;
                return 8;
            }
        }

        /// <summary>Converts a value to the field's type, as ADO does on assignment; Nothing and "" stay Null for non-text fields.</summary>
        internal object Convert(object value)
        {
            if (value == null || value is DBNull)
                return DBNull.Value;
            var culture = System.Globalization.CultureInfo.CurrentCulture;
            switch (Type)
            {
                case DataTypeEnum.adBoolean: return System.Convert.ToBoolean(value, culture);
                case DataTypeEnum.adTinyInt:
                case DataTypeEnum.adUnsignedTinyInt: return System.Convert.ToByte(value, culture);
                case DataTypeEnum.adSmallInt: return System.Convert.ToInt16(value, culture);
                case DataTypeEnum.adInteger: return System.Convert.ToInt32(value, culture);
                case DataTypeEnum.adBigInt: return System.Convert.ToInt64(value, culture);
                case DataTypeEnum.adSingle: return System.Convert.ToSingle(value, culture);
                case DataTypeEnum.adDouble: return System.Convert.ToDouble(value, culture);
                case DataTypeEnum.adCurrency:
                case DataTypeEnum.adDecimal:
                case DataTypeEnum.adNumeric: return System.Convert.ToDecimal(value, culture);
                case DataTypeEnum.adDate:
                case DataTypeEnum.adDBDate:
                case DataTypeEnum.adDBTimeStamp: return System.Convert.ToDateTime(value, culture);
                case DataTypeEnum.adChar:
                case DataTypeEnum.adWChar:
                case DataTypeEnum.adVarChar:
                case DataTypeEnum.adVarWChar:
                case DataTypeEnum.adLongVarChar:
                case DataTypeEnum.adLongVarWChar:
                case DataTypeEnum.adBSTR:
                    string text = System.Convert.ToString(value, culture);
                    if (DefinedSize > 0 && text.Length > DefinedSize)
                        throw new ArgumentException(string.Format("Value of {0} characters is too long for field {1} ({2}).", text.Length, Name, DefinedSize));
                    return text;
                default: return value;
            }
        }
    }

    public class Fields : IEnumerable
    {
        private readonly Recordset _recordset;
        private readonly List<Field> _fields = new List<Field>();

        internal Fields(Recordset recordset)
        {
            _recordset = recordset;
        }

        public int Count { get { return _fields.Count; } }

        /// <summary>A field by 0-based position or by name (without case).</summary>
        public Field this[object Index]
        {
            get
            {
                if (Index is string)
                {
                    foreach (var field in _fields)
                        if (string.Equals(field.Name, (string)Index, StringComparison.OrdinalIgnoreCase))
                            return field;
                    throw new ArgumentException("Item cannot be found in the collection corresponding to the requested name or ordinal: " + Index);
                }
                int ordinal = System.Convert.ToInt32(Index);
                if (ordinal < 0 || ordinal >= _fields.Count)
                    throw new ArgumentException("Item cannot be found in the collection corresponding to the requested name or ordinal: " + Index);
                return _fields[ordinal];
            }
        }

        /// <summary>Adds a column; only before the recordset is opened.</summary>
        public void Append(string Name, DataTypeEnum Type, int DefinedSize = 0, FieldAttributeEnum Attrib = FieldAttributeEnum.adFldUnspecified, object FieldValue = null)
        {
            if (_recordset.State == (int)ObjectStateEnum.adStateOpen)
                throw new InvalidOperationException("Operation is not allowed when the object is open.");
            _fields.Add(new Field(_recordset, _fields.Count, Name, Type, DefinedSize));
        }

        internal void Clear()
        {
            _fields.Clear();
        }

        public IEnumerator GetEnumerator()
        {
            return _fields.GetEnumerator();
        }
    }
}
