/*
 * Selects the editing DataTemplate for an EquationCondition from the CLR type of its property, and
 * can create a new condition for a property. The sealed public override passes conditions to a
 * virtual overload that maps int, decimal, float, string and DateTime to resource keys. A key is
 * resolved by walking up the visual tree from the container. When no template is found, the base
 * selector decides.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

using Equations;

namespace EquationEditor
{
    public class EquationConditionTemplateSelector : DataTemplateSelector
    {
        /// <summary>
        /// Items that are not conditions, and conditions whose type has no matching template, both
        /// fall back to base.SelectTemplate.
        /// </summary>
        public sealed override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            DataTemplate result = null;

            EquationCondition ec = item as EquationCondition;
            if (ec != null)
            {
                result = SelectTemplate(ec, container);
            }

            if (result == null)
            {
                result = base.SelectTemplate(item, container);
            }

            return result;
        }

        /// <summary>
        /// Returns null for a missing property, a missing type, or any type outside the five
        /// handled here. Subclasses can override this to add types and can still use
        /// FindDataTemplateFromResources.
        /// </summary>
        protected virtual DataTemplate SelectTemplate(EquationCondition condition, DependencyObject container)
        {
            DataTemplate result = null;

            if (condition.Property != null && condition.Property.Type != null)
            {
                if (condition.Property.Type == typeof(int))
                {
                    result = FindDataTemplateFromResources("IntCondition_Template", container);
                }
                else if (condition.Property.Type == typeof(decimal))
                {
                    result = FindDataTemplateFromResources("MoneyCondition_Template", container);
                }
                else if (condition.Property.Type == typeof(float))
                {
                    result = FindDataTemplateFromResources("FloatCondition_Template", container);
                }
                else if (condition.Property.Type == typeof(string))
                {
                    result = FindDataTemplateFromResources("StringCondition_Template", container);
                }
                else if (condition.Property.Type == typeof(DateTime))
                {
                    result = FindDataTemplateFromResources("DateCondition_Template", container);
                }
            }

            return result;
        }

        /// <summary>
        /// Tries TryFindResource on each FrameworkElement from the container upward and skips other
        /// elements. It stops at the first DataTemplate found under the key, or returns null when
        /// the walk reaches the top of the visual tree.
        /// </summary>
        protected DataTemplate FindDataTemplateFromResources(string dataTemplateKey, DependencyObject container)
        {
            FrameworkElement cs = null;
            DataTemplate result = null;

            while (result == null)
            {
                cs = container as FrameworkElement;
                if (cs != null)
                {
                    result = cs.TryFindResource(dataTemplateKey) as DataTemplate;
                }
                if (result == null)
                {
                    container = VisualTreeHelper.GetParent(container);
                    if (container == null)
                    {
                        break;
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// The new condition holds only a property operand with the Equal operator, so its Value is
        /// null and HasValue is false until the user enters a value.
        /// </summary>
        public virtual EquationCondition GenerateEquationCondition(Equation eqn, Property property)
        {
            LogicalOperator oper = LogicalOperator.Equal;

            LogicalCondition lc = new LogicalCondition(oper);
            PropertyCondition property_condition = new PropertyCondition(property);
            lc.Operands.Add(property_condition);

            return new EquationCondition(eqn, lc);
        }
    }
}
