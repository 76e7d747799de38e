/*
 * Computes a TabIndex for an EquationCondition from its position in its parent's Items list, so
 * that the fields of consecutive conditions tab in order. The position is scaled by
 * IndexMultiplier, and the binding parameter adds an offset within the condition. The conversion
 * is one-way.
 */
using System;
using System.Globalization;
using System.Windows.Data;

namespace EquationEditor
{
    public class EquationConditionTabIndexCalculator: IValueConverter
    {
        #region Constructors

        public EquationConditionTabIndexCalculator()
        {
        }

        public EquationConditionTabIndexCalculator(int indexMultiplier)
        {
            _indexMultiplier = indexMultiplier;
        }

        #endregion

        #region IValueConverter Members
        
        /// <summary>
        /// Returns Binding.DoNothing when the item is not a condition, has no parent, or is not in
        /// the parent's items. Example: index 2 with multiplier 10 and parameter "3" gives 23. A
        /// parameter that is missing or not a number adds 0.
        /// </summary>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            EquationCondition condition = value as EquationCondition;
            if (condition == null)
            {
                return Binding.DoNothing;
            }
            if (condition.Parent == null)
            {
                return Binding.DoNothing;
            }
            int i = condition.Parent.Items.IndexOf(condition);
            if (i >= 0)
            {
                int j = 0;
                int.TryParse(parameter as string, out j);
                return (i * IndexMultiplier) + j;
            }
            return Binding.DoNothing;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return Binding.DoNothing;
        }

        #endregion
        #region IndexMultiplier

        private int _indexMultiplier = 1;

        /// <summary>
        /// Clamps assigned values to the range 1 through 9999, so 0 or a negative becomes 1 and
        /// 20000 becomes 9999.
        /// </summary>
        public int IndexMultiplier
        {
            get
            {
                return _indexMultiplier;
            }
            set
            {
                if (value < 1)
                {
                    _indexMultiplier = 1;
                }
                else if (value > 9999)
                {
                    _indexMultiplier = 9999;
                }
                else
                {
                    _indexMultiplier = value;
                }
            }
        }

        #endregion
    }
}
