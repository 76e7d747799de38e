// Stand-in for ADO's Recordset, which is COM: a managed, client-side, disconnected recordset.
// Columns are appended and the set opened with no source, or it is opened from a file that holds a
// recordset persisted in ADO's XML format. Rows are added, changed and deleted in memory (deleted
// rows go at UpdateBatch); Sort, Find, the Move methods, Bookmark and GetString work as in ADO. As
// in ADO, MoveFirst and MoveLast on an empty set, and reading a field off a row, raise an error.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;

namespace ADODB
{
    public class Recordset
    {
        private sealed class Row
        {
            public object[] Values;
            public bool Deleted;
        }

        private readonly List<Row> _rows = new List<Row>();
        private int _position = -1;
        private string _sort = string.Empty;

        public Recordset()
        {
            Fields = new Fields(this);
            CursorLocation = CursorLocationEnum.adUseServer;
            CursorType = CursorTypeEnum.adOpenForwardOnly;
            LockType = LockTypeEnum.adLockReadOnly;
        }

        public Fields Fields { get; }
        public int State { get; private set; }
        public CursorLocationEnum CursorLocation { get; set; }
        public CursorTypeEnum CursorType { get; set; }
        public LockTypeEnum LockType { get; set; }
        public object ActiveConnection { get; set; }

        public bool EOF { get { return _position >= _rows.Count || RecordCount == 0; } }
        public bool BOF { get { return _position < 0 || RecordCount == 0; } }
        public int RecordCount { get { return _rows.Count(r => !r.Deleted); } }

        /// <summary>Identifies the current row; setting it makes that row current again.</summary>
        public object Bookmark
        {
            get { return CurrentRow(); }
            set
            {
                int index = _rows.IndexOf(value as Row);
                if (index < 0)
                    throw new ArgumentException("The bookmark is not valid.");
                _position = index;
            }
        }

        /// <summary>
        /// With no source, opens the columns appended to Fields as an empty set; with a file name,
        /// loads the recordset persisted there in ADO's XML format.
        /// </summary>
        public void Open(object Source = null, object ActiveConnection = null, CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified,
            LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, int Options = -1)
        {
            if (State == (int)ObjectStateEnum.adStateOpen)
                throw new InvalidOperationException("Operation is not allowed when the object is open.");
            if (ActiveConnection != null)
                this.ActiveConnection = ActiveConnection;
            if (CursorType != CursorTypeEnum.adOpenUnspecified)
                this.CursorType = CursorType;
            if (LockType != LockTypeEnum.adLockUnspecified)
                this.LockType = LockType;
            _rows.Clear();
            if (Source is string && ((string)Source).Length > 0)
            {
                Fields.Clear();
                LoadXml((string)Source);
            }
            else if (Fields.Count == 0)
            {
                throw new InvalidOperationException("The recordset has no columns and no source.");
            }
            State = (int)ObjectStateEnum.adStateOpen;
            _position = _rows.Count > 0 ? 0 : -1;
            if (_rows.Count > 0 && _sort.Length > 0)
                ApplySort();
        }

        public void Close()
        {
            if (State != (int)ObjectStateEnum.adStateOpen)
                throw new InvalidOperationException("Operation is not allowed when the object is closed.");
            _rows.Clear();
            _position = -1;
            State = (int)ObjectStateEnum.adStateClosed;
        }

        public void AddNew()
        {
            RequireOpen();
            var values = new object[Fields.Count];
            for (int i = 0; i < values.Length; i++)
                values[i] = DBNull.Value;
            _rows.Add(new Row { Values = values });
            _position = _rows.Count - 1;
        }

        /// <summary>Changes are kept as they are made, so Update only checks that there is a current row.</summary>
        public void Update()
        {
            CurrentRow();
        }

        /// <summary>Deleted rows are dropped; there is no database to send the batch to.</summary>
        public void UpdateBatch(AffectEnum AffectRecords = AffectEnum.adAffectAll)
        {
            RequireOpen();
            Row current = _position >= 0 && _position < _rows.Count ? _rows[_position] : null;
            int next = _position;
            while (current != null && current.Deleted && ++next < _rows.Count)
                current = _rows[next];
            if (current != null && current.Deleted)
                current = null;
            _rows.RemoveAll(r => r.Deleted);
            _position = current != null ? _rows.IndexOf(current) : (_position < 0 ? -1 : _rows.Count);
        }

        /// <summary>Marks the current row deleted; it stays current until the next move.</summary>
        public void Delete(AffectEnum AffectRecords = AffectEnum.adAffectCurrent)
        {
            if (AffectRecords != AffectEnum.adAffectCurrent)
                throw new NotSupportedException("Only the current record can be deleted.");
            CurrentRow().Deleted = true;
        }

        /// <summary>Column names with an optional ASC or DESC, separated by commas; "" keeps the order rows were added in.</summary>
        public string Sort
        {
            get { return _sort; }
            set
            {
                _sort = value ?? string.Empty;
                if (State == (int)ObjectStateEnum.adStateOpen)
                    ApplySort();
            }
        }

        public void MoveFirst()
        {
            RequireRows();
            ApplySort();
            _position = NextVisible(-1, 1);
        }

        public void MoveLast()
        {
            RequireRows();
            ApplySort();
            _position = NextVisible(_rows.Count, -1);
        }

        public void MoveNext()
        {
            if (EOF)
                throw new InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.");
            _position = NextVisible(_position, 1);
        }

        /// <summary>
        /// Searches for the first row that meets a "Column operator value" criterion (=, &lt;&gt;,
        /// &lt;, &gt;, &lt;=, &gt;=, LIKE with * or %), starting at Start or at the current row; a
        /// miss leaves the set at EOF searching forward and at BOF searching backward.
        /// </summary>
        public void Find(string Criteria, int SkipRecords = 0, SearchDirectionEnum SearchDirection = SearchDirectionEnum.adSearchForward, object Start = null)
        {
            RequireOpen();
            var match = Regex.Match(Criteria ?? string.Empty, @"^\s*\[?(?<name>[^\]<>=!]+?)\]?\s*(?<op><=|>=|<>|=|<|>|\blike\b)\s*(?<value>.+?)\s*$", RegexOptions.IgnoreCase);
            if (!match.Success)
                throw new ArgumentException("The criteria are not valid: " + Criteria);
            var field = Fields[match.Groups["name"].Value.Trim()];
            string op = match.Groups["op"].Value.ToUpperInvariant();
            object wanted = ParseLiteral(match.Groups["value"].Value);
            int step = SearchDirection == SearchDirectionEnum.adSearchBackward ? -1 : 1;
            int index = Start != null ? _rows.IndexOf(Start as Row) : _position;
            if (index < 0 && step < 0 || index >= _rows.Count && step > 0)
                index = step > 0 ? _rows.Count : -1;
            else
            {
                index = Math.Max(-1, Math.Min(index, _rows.Count)) + SkipRecords * step;
                for (; index >= 0 && index < _rows.Count; index += step)
                    if (!_rows[index].Deleted && Matches(_rows[index].Values[field.Ordinal], op, wanted))
                        break;
            }
            _position = index < 0 ? -1 : Math.Min(index, _rows.Count);
        }

        /// <summary>
        /// The rows from the current one on, NumRows of them (-1 for all), as text: columns joined by
        /// ColumnDelimeter, each row ended by RowDelimeter, Null written as NullExpr. An empty
        /// delimiter is taken as not given (tab and carriage return). The set is left after the
        /// last row read.
        /// </summary>
        public string GetString(StringFormatEnum StringFormat = StringFormatEnum.adClipString, int NumRows = -1,
            string ColumnDelimeter = "\t", string RowDelimeter = "\r", string NullExpr = "")
        {
            if (EOF || BOF)
                throw new InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.");
            if (string.IsNullOrEmpty(ColumnDelimeter))
                ColumnDelimeter = "\t";
            if (string.IsNullOrEmpty(RowDelimeter))
                RowDelimeter = "\r";
            var text = new StringBuilder();
            for (int count = 0; !EOF && (NumRows < 0 || count < NumRows); count++)
            {
                var values = _rows[_position].Values;
                for (int i = 0; i < values.Length; i++)
                {
                    if (i > 0)
                        text.Append(ColumnDelimeter);
                    text.Append(values[i] is DBNull ? NullExpr : Convert.ToString(values[i], CultureInfo.CurrentCulture));
                }
                text.Append(RowDelimeter);
                _position = NextVisible(_position, 1);
            }
            return text.ToString();
        }

        internal object GetValue(int ordinal)
        {
            return CurrentRow().Values[ordinal];
        }

        internal void SetValue(int ordinal, object value)
        {
            var row = CurrentRow();
            if (LockType == LockTypeEnum.adLockReadOnly && State == (int)ObjectStateEnum.adStateOpen && ActiveConnection != null)
                throw new InvalidOperationException("The recordset is read-only.");
            row.Values[ordinal] = value;
        }

        private Row CurrentRow()
        {
            RequireOpen();
            if (_position < 0 || _position >= _rows.Count || _rows[_position].Deleted)
                throw new InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.");
            return _rows[_position];
        }

        private void RequireOpen()
        {
            if (State != (int)ObjectStateEnum.adStateOpen)
                throw new InvalidOperationException("Operation is not allowed when the object is closed.");
        }

        private void RequireRows()
        {
            RequireOpen();
            if (RecordCount == 0)
                throw new InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.");
        }

        private int NextVisible(int from, int step)
        {
            int index = from + step;
            while (index >= 0 && index < _rows.Count && _rows[index].Deleted)
                index += step;
            return index < 0 ? -1 : Math.Min(index, _rows.Count);
        }

        private void ApplySort()
        {
            if (_sort.Length == 0 || _rows.Count < 2)
                return;
            Row current = _position >= 0 && _position < _rows.Count ? _rows[_position] : null;
            var keys = _sort.Split(',').Select(k => k.Trim()).Where(k => k.Length > 0).Select(k =>
            {
                var parts = k.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                bool descending = parts.Length > 1 && parts[parts.Length - 1].Equals("DESC", StringComparison.OrdinalIgnoreCase);
                bool marked = parts.Length > 1 && (descending || parts[parts.Length - 1].Equals("ASC", StringComparison.OrdinalIgnoreCase));
                string name = marked ? string.Join(" ", parts.Take(parts.Length - 1)) : k;
                return new { Ordinal = Fields[name.Trim('[', ']')].Ordinal, Descending = descending };
            }).ToList();
            var order = _rows.Select((row, index) => Tuple.Create(row, index)).ToList();
            order.Sort((a, b) =>
            {
                foreach (var key in keys)
                {
                    int result = CompareValues(a.Item1.Values[key.Ordinal], b.Item1.Values[key.Ordinal]);
                    if (result != 0)
                        return key.Descending ? -result : result;
                }
                return a.Item2.CompareTo(b.Item2);
            });
            var sorted = order.Select(x => x.Item1).ToList();
            _rows.Clear();
            _rows.AddRange(sorted);
            if (current != null)
                _position = _rows.IndexOf(current);
        }

        private static int CompareValues(object a, object b)
        {
            bool nullA = a == null || a is DBNull, nullB = b == null || b is DBNull;
            if (nullA || nullB)
                return nullA == nullB ? 0 : (nullA ? -1 : 1);
            if (a is string || b is string)
                return string.Compare(Convert.ToString(a, CultureInfo.CurrentCulture), Convert.ToString(b, CultureInfo.CurrentCulture), StringComparison.CurrentCultureIgnoreCase);
            if (a is IComparable && a.GetType() == b.GetType())
                return ((IComparable)a).CompareTo(b);
            return Convert.ToDouble(a, CultureInfo.CurrentCulture).CompareTo(Convert.ToDouble(b, CultureInfo.CurrentCulture));
        }

        private static object ParseLiteral(string text)
        {
            if (text.Length >= 2 && text[0] == '\'' && text[text.Length - 1] == '\'')
                return text.Substring(1, text.Length - 2).Replace("''", "'");
            if (text.Length >= 2 && text[0] == '#' && text[text.Length - 1] == '#')
                return DateTime.Parse(text.Substring(1, text.Length - 2), CultureInfo.CurrentCulture);
            if (text.Equals("NULL", StringComparison.OrdinalIgnoreCase))
                return DBNull.Value;
            return double.Parse(text, CultureInfo.InvariantCulture);
        }

        private static bool Matches(object value, string op, object wanted)
        {
            if (op == "LIKE")
            {
                if (value is DBNull)
                    return false;
                string pattern = "^" + Regex.Escape(Convert.ToString(wanted, CultureInfo.CurrentCulture)).Replace("\\*", ".*").Replace("%", ".*") + "$";
                return Regex.IsMatch(Convert.ToString(value, CultureInfo.CurrentCulture), pattern, RegexOptions.IgnoreCase);
            }
            if (wanted is DBNull || value is DBNull)
                return (op == "=") == (wanted is DBNull && value is DBNull);
            int result = wanted is string ? CompareValues(Convert.ToString(value, CultureInfo.CurrentCulture), wanted) : CompareValues(value is DateTime ? value : Convert.ToDouble(value, CultureInfo.CurrentCulture), wanted);
            switch (op)
            {
                case "=": return result == 0;
                case "<>": return result != 0;
                case "<": return result < 0;
                case ">": return result > 0;
                case "<=": return result <= 0;
                default: return result >= 0;
            }
        }

        // ADO's XML persistence format: the columns in an s:Schema, the rows as z:row attributes.
        private const string SchemaNamespace = "uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882";
        private const string DataTypeNamespace = "uuid:C2F41010-65B3-11d1-A29F-00AA00C14882";
        private const string RowsetNamespace = "urn:schemas-microsoft-com:rowset";
        private const string RowNamespace = "#RowsetSchema";

        private void LoadXml(string fileName)
        {
            var document = new XmlDocument { XmlResolver = null };
            document.Load(fileName);
            var names = new XmlNamespaceManager(document.NameTable);
            names.AddNamespace("s", SchemaNamespace);
            names.AddNamespace("dt", DataTypeNamespace);
            names.AddNamespace("rs", RowsetNamespace);
            names.AddNamespace("z", RowNamespace);
            var columns = document.SelectNodes("//s:Schema/s:ElementType/s:AttributeType", names);
            if (columns.Count == 0)
                throw new InvalidOperationException("The file does not hold a persisted recordset: " + fileName);
            var attributeNames = new List<string>();
            foreach (XmlElement column in columns)
            {
                var type = column.SelectSingleNode("s:datatype", names) as XmlElement;
                string dtType = type != null ? type.GetAttribute("type", DataTypeNamespace) : column.GetAttribute("type", DataTypeNamespace);
                string dbType = type != null ? type.GetAttribute("dbtype", RowsetNamespace) : string.Empty;
                string maxLength = type != null ? type.GetAttribute("maxLength", DataTypeNamespace) : string.Empty;
                bool fixedLength = type != null && type.GetAttribute("fixedlength", RowsetNamespace) == "true";
                string displayName = column.GetAttribute("name", RowsetNamespace);
                attributeNames.Add(column.GetAttribute("name"));
                Fields.Append(displayName.Length > 0 ? displayName : column.GetAttribute("name"), XmlType(dtType, dbType, fixedLength),
                    maxLength.Length > 0 ? int.Parse(maxLength, CultureInfo.InvariantCulture) : 0);
            }
            foreach (XmlElement element in document.SelectNodes("//rs:data/z:row | //rs:data/rs:insert/z:row", names))
            {
                var values = new object[Fields.Count];
                for (int i = 0; i < values.Length; i++)
                {
                    var attribute = element.GetAttributeNode(attributeNames[i]);
                    values[i] = attribute == null ? DBNull.Value : XmlValue(Fields[i].Type, attribute.Value);
                }
                _rows.Add(new Row { Values = values });
            }
        }

        private static DataTypeEnum XmlType(string dtType, string dbType, bool fixedLength)
        {
            switch (dtType)
            {
                case "string": return fixedLength ? DataTypeEnum.adWChar : DataTypeEnum.adVarWChar;
                case "boolean": return DataTypeEnum.adBoolean;
                case "ui1": return DataTypeEnum.adUnsignedTinyInt;
                case "i1": return DataTypeEnum.adTinyInt;
                case "i2": return DataTypeEnum.adSmallInt;
                case "int":
                case "i4": return DataTypeEnum.adInteger;
                case "i8": return DataTypeEnum.adBigInt;
                case "r4": return DataTypeEnum.adSingle;
                case "float":
                case "r8": return DataTypeEnum.adDouble;
                case "number": return dbType == "currency" ? DataTypeEnum.adCurrency : DataTypeEnum.adNumeric;
                case "dateTime":
                case "dateTime.tz": return DataTypeEnum.adDBTimeStamp;
                case "date": return DataTypeEnum.adDBDate;
                case "uuid": return DataTypeEnum.adGUID;
                case "bin.hex": return DataTypeEnum.adVarBinary;
                default: return DataTypeEnum.adVarWChar;
            }
        }

        private static object XmlValue(DataTypeEnum type, string text)
        {
            var invariant = CultureInfo.InvariantCulture;
            switch (type)
            {
                case DataTypeEnum.adBoolean: return text == "1" || text.Equals("true", StringComparison.OrdinalIgnoreCase);
                case DataTypeEnum.adUnsignedTinyInt: return byte.Parse(text, invariant);
                case DataTypeEnum.adTinyInt: return sbyte.Parse(text, invariant);
                case DataTypeEnum.adSmallInt: return short.Parse(text, invariant);
                case DataTypeEnum.adInteger: return int.Parse(text, invariant);
                case DataTypeEnum.adBigInt: return long.Parse(text, invariant);
                case DataTypeEnum.adSingle: return float.Parse(text, invariant);
                case DataTypeEnum.adDouble: return double.Parse(text, invariant);
                case DataTypeEnum.adCurrency:
                case DataTypeEnum.adNumeric: return decimal.Parse(text, invariant);
                case DataTypeEnum.adDBTimeStamp:
                case DataTypeEnum.adDBDate: return DateTime.Parse(text, invariant);
                case DataTypeEnum.adGUID: return new Guid(text);
                case DataTypeEnum.adVarBinary: return Enumerable.Range(0, text.Length / 2).Select(i => Convert.ToByte(text.Substring(i * 2, 2), 16)).ToArray();
                default: return text;
            }
        }
    }
}
