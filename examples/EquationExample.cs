using System;
using System.Threading;
using Equations;
using EquationEditor;

namespace Examples
{
    // 001: a window with the search-condition editor over a small equation; each change prints the
    // equation's text. It is WPF, so it runs on Windows only.
    internal static class EquationExample
    {
        public static int Run(string[] args)
        {
            var thread = new Thread(Show);
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            thread.Join();
            return 0;
        }

        private static void Show()
        {
            var camera = new Property("Camera", typeof(int), 1);
            var plate = new Property("Plate", typeof(string), 1);
            var equation = new Equation("Search");
            equation.Properties.AddRange(new[] { camera, plate, new Property("Amount", typeof(decimal), 2), new Property("Time", typeof(DateTime), 3) });
            var and = new LogicalCondition(LogicalOperator.And);
            foreach (var comparison in new[] { Compare(camera, 3), Compare(plate, "ABC123") })
                and.Operands.Add(comparison);
            var or = new LogicalCondition(LogicalOperator.Or);
            or.Operands.Add(and);
            equation.RootCondition = or;

            var builder = new EquationBuilder { Equation = equation };
            builder.EquationChanged += (sender, e) => Console.WriteLine(builder.Description);
            Console.WriteLine(Equations.Translators.LogicalTextTranslator.Instance.Translate(builder.Equation));
            new System.Windows.Application().Run(new System.Windows.Window { Title = "Search", Content = builder, Width = 500, Height = 300 });
        }

        private static LogicalCondition Compare(Property property, object value)
        {
            var condition = new LogicalCondition(LogicalOperator.Equal);
            condition.Operands.Add(new PropertyCondition(property));
            condition.Operands.Add(new LeafCondition(value));
            return condition;
        }
    }
}
