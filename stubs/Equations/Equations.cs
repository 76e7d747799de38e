// Stand-in for the equations library: a search condition as a tree of logical conditions over
// properties and values, and its translation to text. The model and the translation do their real
// work with the members that the editor (001) calls.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Equations
{
    /// <summary>A node of an equation's condition tree.</summary>
    public abstract class Condition
    {
    }

    /// <summary>
    /// The operators of logical conditions: the combining ones (And, Or, Nand, Nor, Xor) over
    /// conditions, and Equal, a comparison of a property with a value.
    /// </summary>
    public sealed class LogicalOperator
    {
        public static readonly LogicalOperator And = new LogicalOperator("AND");
        public static readonly LogicalOperator Or = new LogicalOperator("OR");
        public static readonly LogicalOperator Nand = new LogicalOperator("NAND");
        public static readonly LogicalOperator Nor = new LogicalOperator("NOR");
        public static readonly LogicalOperator Xor = new LogicalOperator("XOR");
        public static readonly LogicalOperator Equal = new LogicalOperator("=");

        private readonly string _text;

        private LogicalOperator(string text)
        {
            _text = text;
        }

        public override string ToString()
        {
            return _text;
        }
    }

    public class LogicalCondition : Condition
    {
        public LogicalCondition(LogicalOperator op)
        {
            Operator = op;
        }

        public LogicalOperator Operator { get; set; }

        public List<Condition> Operands { get; } = new List<Condition>();
    }

    /// <summary>An operand that stands for a property of what is searched.</summary>
    public class PropertyCondition : Condition
    {
        public PropertyCondition(Property property)
        {
            Property = property;
        }

        public Property Property { get; }
    }

    /// <summary>An operand that is a value.</summary>
    public class LeafCondition : Condition
    {
        public LeafCondition(object value)
        {
            Object = value;
        }

        public object Object { get; }
    }

    /// <summary>A property that conditions can compare; properties sort by priority, then name.</summary>
    public class Property : IComparable<Property>
    {
        public Property(string name, Type type, int priority)
        {
            Name = name;
            Type = type;
            Priority = priority;
        }

        public string Name { get; }
        public Type Type { get; }
        public int Priority { get; }

        public int CompareTo(Property other)
        {
            if (other == null)
                return 1;
            int result = Priority.CompareTo(other.Priority);
            return result != 0 ? result : string.Compare(Name, other.Name, StringComparison.CurrentCulture);
        }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>A named search condition over the properties it offers.</summary>
    public class Equation
    {
        public Equation(string name)
        {
            Name = name;
        }

        public string Name { get; }

        public Condition RootCondition { get; set; }

        public List<Property> Properties { get; } = new List<Property>();

        /// <summary>The values that the equation's conditions compare the property with, each once.</summary>
        public object[] GetValues(Property property)
        {
            var values = new List<object>();
            Collect(RootCondition, property, values);
            return values.Distinct().ToArray();
        }

        private static void Collect(Condition condition, Property property, List<object> values)
        {
            var logical = condition as LogicalCondition;
            if (logical == null)
                return;
            if (logical.Operands.OfType<PropertyCondition>().Any(p => p.Property == property))
                values.AddRange(logical.Operands.OfType<LeafCondition>().Select(l => l.Object).Where(o => o != null));
            foreach (var operand in logical.Operands)
                Collect(operand, property, values);
        }
    }
}

namespace Equations.Translators
{
    using System.Globalization;

    /// <summary>
    /// Writes an equation as text: a comparison as "Name = value" (text values quoted), a
    /// combination as the operands that write something joined by the operator, in parentheses
    /// when nested.
    /// </summary>
    public sealed class LogicalTextTranslator
    {
        public static readonly LogicalTextTranslator Instance = new LogicalTextTranslator();

        private LogicalTextTranslator()
        {
        }

        public string Translate(Equation equation)
        {
            return Translate(equation.RootCondition, false);
        }

        private static string Translate(Condition condition, bool nested)
        {
            var property = condition as PropertyCondition;
            if (property != null)
                return property.Property.Name;
            var leaf = condition as LeafCondition;
            if (leaf != null)
                return leaf.Object is string ? "'" + leaf.Object + "'" : Convert.ToString(leaf.Object, CultureInfo.InvariantCulture);
            var logical = condition as LogicalCondition;
            if (logical == null)
                return string.Empty;
            // Operands that write nothing (a group with no values) are left out before joining.
            var operands = logical.Operands.Where(o => Translate(o, true).Length > 0).ToList();
            if (operands.Count == 0)
                return string.Empty;
            if (operands.Count == 1)
                return Translate(operands[0], nested);
            var text = string.Join(" " + logical.Operator + " ", operands.Select(o => Translate(o, true)));
            return nested && logical.Operator != LogicalOperator.Equal ? "(" + text + ")" : text;
        }
    }
}
