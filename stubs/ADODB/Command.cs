// Stand-in for ADO's Command, Parameters and Parameter. There is no ADO connection here: the suite
// hands a command's text, type and parameters on to SqlClient, so these only carry them.
using System;
using System.Collections;
using System.Collections.Generic;

namespace ADODB
{
    public class Parameter
    {
        public string Name { get; set; }
        public DataTypeEnum Type { get; set; }
        public ParameterDirectionEnum Direction { get; set; }
        public int Size { get; set; }
        public object Value { get; set; }
    }

    public class Parameters : IEnumerable
    {
        private readonly List<Parameter> _parameters = new List<Parameter>();

        public int Count { get { return _parameters.Count; } }

        /// <summary>A parameter by 0-based position or by name (without case).</summary>
        public Parameter this[object Index]
        {
            get
            {
                if (Index is string)
                {
                    foreach (var parameter in _parameters)
                        if (string.Equals(parameter.Name, (string)Index, StringComparison.OrdinalIgnoreCase))
                            return parameter;
                    throw new ArgumentException("Item cannot be found in the collection corresponding to the requested name or ordinal: " + Index);
                }
                return _parameters[Convert.ToInt32(Index)];
            }
        }

        public void Append(object Object)
        {
            _parameters.Add((Parameter)Object);
        }

        public void Delete(object Index)
        {
            _parameters.Remove(this[Index]);
        }

        public IEnumerator GetEnumerator()
        {
            return _parameters.GetEnumerator();
        }
    }

    public class Command
    {
        public Command()
        {
            CommandText = string.Empty;
            CommandType = CommandTypeEnum.adCmdUnknown;
            CommandTimeout = 30;
            Parameters = new Parameters();
        }

        public string CommandText { get; set; }
        public CommandTypeEnum CommandType { get; set; }
        public int CommandTimeout { get; set; }
        public object ActiveConnection { get; set; }
        public Parameters Parameters { get; }

        public Parameter CreateParameter(string Name = "", DataTypeEnum Type = DataTypeEnum.adEmpty,
            ParameterDirectionEnum Direction = ParameterDirectionEnum.adParamInput, int Size = 0, object Value = null)
        {
            return new Parameter { Name = Name, Type = Type, Direction = Direction, Size = Size, Value = Value };
        }
    }
}
