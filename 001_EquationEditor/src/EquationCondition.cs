/*
 * Wraps one comparison of an equation property against a value as a WPF dependency object that
 * editors bind to. The constructor unpacks a LogicalCondition into the Property, Operator and
 * Value dependency properties, and ToLogicalCondition builds a new one from them. Each change to
 * those three goes through a static callback that raises INotifyPropertyChanged and, through a
 * virtual hook, LogicalConditionChanged. A Property change also clears the cached Values list and
 * re-coerces Value to the new property type. Values is read lazily from the equation and stays
 * dirty until the equation returns a list.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Threading;

using Equations;
using Zenvito.Common;
using Zenvito.Common.Extensions;

namespace EquationEditor
{
    public class EquationCondition : DependencyObject, INotifyPropertyChanged
    {
        #region Constructors

        /// <summary>
        /// With no equation, GetRecentValues returns null, so Values stays an empty array.
        /// </summary>
        public EquationCondition()
        {
        }

        /// <summary>
        /// Throws on a null condition, on an operator that Operator_Validate refuses, or on more
        /// than two operands; with no operands, Property and Value keep their defaults.
        /// </summary>
        public EquationCondition(Equation eqn, LogicalCondition condition)
        {
            if (condition == null)
            {
                throw new ArgumentNullException("condition");
            }
            if (!Operator_Validate(condition.Operator))
            {
                throw new ArgumentException(string.Format("Operator {0} is invalid.", condition.Operator));
            }
            if (condition.Operands.Count > 2)
            {
                throw new ArgumentException(string.Format("condition has {0} operands.", condition.Operands.Count));
            }

            _equation = eqn;

            // Validation has already thrown for any non-null operator that is not a
            // LogicalOperator, so this cast yields either the operator or null, and
            // Operator_Validate accepts null.
            Operator = condition.Operator as LogicalOperator;
            // Value is coerced against the property type and would be dropped to null if no
            // property were set yet, so the last property operand is set before any value.
            Property = condition.Operands.OfType<PropertyCondition>().LastOrDefault()?.Property;
            // Property operands are reassigned in order, so the last one wins; a leaf's Object is
            // coerced against the property current at that point and is coerced again whenever a
            // later property operand replaces it.
            foreach (var c in condition.Operands)
            {
                if (c is PropertyCondition)
                {
                    Property = (c as PropertyCondition).Property;
                }
                else if (c is LeafCondition)
                {
                    Value = (c as LeafCondition).Object;
                }
            }
        }

        #endregion

        #region Equations

        /// <summary>
        /// Read by GetRecentValues to supply Values; it is assigned only by the constructor.
        /// </summary>
        private Equation _equation = null;

        #endregion

        #region Parent

        private EquationAndCondition _parent = null;

        /// <summary>
        /// EquationConditionTabIndexCalculator uses this owner to find the condition's position in
        /// Parent.Items.
        /// </summary>
        internal EquationAndCondition Parent
        {
            get
            {
                return _parent;
            }
            set
            {
                _parent = value;
            }
        }

        #endregion

        protected Equation Equation
        {
            get
            {
                return _equation;
            }
        }

        #region Property

        public static DependencyProperty PropertyProperty =
            DependencyProperty.Register("Property",
            typeof(Property),
            typeof(EquationCondition),
            new FrameworkPropertyMetadata(
                (Property)null,
                FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                new PropertyChangedCallback(Property_Changed)));

        public Property Property
        {
            get
            {
                return GetValue(PropertyProperty) as Property;
            }
            set
            {
                SetValue(PropertyProperty, value);
            }
        }

        /// <summary>
        /// Order matters: the stale Values list is dropped first, then Value is re-coerced to the
        /// new type, and only then are listeners told. If the coercion changes Value, for example
        /// to null, Value_Changed fires before the notices for Property.
        /// </summary>
        private static void Property_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            EquationCondition obj = sender as EquationCondition;
            if (obj != null)
            {
                obj.InvalidateValues();
                obj.Value = Value_Coerce(obj, obj.Value);
                obj.OnPropertyChanged(e.OldValue as Property, e.NewValue as Property);
                obj.RaisePropertyChanged("Property");
            }
        }

        /// <summary>
        /// Subclasses that override this without calling the base stop LogicalConditionChanged for
        /// property changes.
        /// </summary>
        protected virtual void OnPropertyChanged(Property oldValue, Property newValue)
        {
            this.OnLogicalConditionChanged(EventArgs.Empty);
        }

        #endregion

        #region Operator
        
        /// <summary>
        /// WPF runs Operator_Validate on every set, so assigning And, Or, Nand, Nor or Xor throws
        /// instead of storing the operator; the default is Equal.
        /// </summary>
        public static DependencyProperty OperatorProperty =
            DependencyProperty.Register("Operator",
            typeof(LogicalOperator),
            typeof(EquationCondition),
            new FrameworkPropertyMetadata(
                LogicalOperator.Equal,
                FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                new PropertyChangedCallback(Operator_Changed)),
            new ValidateValueCallback(Operator_Validate));

        public LogicalOperator Operator
        {
            get
            {
                return GetValue(OperatorProperty) as LogicalOperator;
            }
            set
            {
                SetValue(OperatorProperty, value);
            }
        }

        /// <summary>
        /// Rejects any non-null value that is not a LogicalOperator, as well as the five combining
        /// operators. It accepts null and every other LogicalOperator, such as Equal.
        /// </summary>
        private static bool Operator_Validate(object value)
        {
            LogicalOperator op = value as LogicalOperator;
            if (op == null && value != null)
            {
                return false;
            }
            if (op == LogicalOperator.And)
            {
                return false;
            }
            if (op == LogicalOperator.Nand)
            {
                return false;
            }
            if (op == LogicalOperator.Nor)
            {
                return false;
            }
            if (op == LogicalOperator.Or)
            {
                return false;
            }
            if (op == LogicalOperator.Xor)
            {
                return false;
            }
            return true;
        }

        private static void Operator_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            EquationCondition obj = sender as EquationCondition;
            if (obj != null)
            {
                obj.OnOperatorChanged(e.OldValue as LogicalOperator, e.NewValue as LogicalOperator);
                obj.RaisePropertyChanged("Operator");
            }
        }

        protected virtual void OnOperatorChanged(LogicalOperator oldValue, LogicalOperator newValue)
        {
            this.OnLogicalConditionChanged(EventArgs.Empty);
        }
        
        #endregion

        #region Value

        /// <summary>
        /// The true argument prohibits animation, and LostFocus makes two-way bindings write edits
        /// back only when the editor loses focus, not on each keystroke.
        /// </summary>
        public static DependencyProperty ValueProperty =
            DependencyProperty.Register("Value",
            typeof(object),
            typeof(EquationCondition),
            new FrameworkPropertyMetadata(
                (object)null,
                FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                new PropertyChangedCallback(Value_Changed),
                new CoerceValueCallback(Value_Coerce),
                true,
                System.Windows.Data.UpdateSourceTrigger.LostFocus));

        public object Value
        {
            get
            {
                return GetValue(ValueProperty);
            }
            set
            {
                SetValue(ValueProperty, value);
            }
        }

        /// <summary>
        /// Yields null when the sender is not an EquationCondition, when no Property is set, or for
        /// an empty string. Otherwise the value keeps its type if the property type accepts it, or
        /// is converted with Convert.ChangeType.
        /// </summary>
        private static object Value_Coerce(DependencyObject sender, object value)
        {
            EquationCondition h = sender as EquationCondition;
            if (h == null)
            {
                return null;
            }
            if (h.Property == null)
            {
                return null;
            }
            if (value != null)
            {
                Type valueType = value.GetType();
                if (valueType == typeof(string) && (value as string).Length == 0)
                {
                    return null;
                }
                // For an int property, the string "42" becomes the int 42, while "abc" makes
                // ChangeType throw and the value becomes null.
                if (!h.Property.Type.IsAssignableFrom(valueType))
                {
                    try
                    {
                        value = Convert.ChangeType(value, h.Property.Type);
                    }
                    catch (Exception)
                    {
                        return null;
                    }
                }
            }
            return value;
        }

        /// <summary>
        /// HasValue follows the coerced value, so a value that coercion discarded leaves HasValue
        /// false and ToLogicalCondition returns null.
        /// </summary>
        private static void Value_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            EquationCondition h = sender as EquationCondition;
            if (h != null)
            {
                h.HasValue = (h.Value != null);
                h.OnValueChanged(e.OldValue, e.NewValue);
                h.RaisePropertyChanged("Value");
            }
        }

        protected virtual void OnValueChanged(object oldValue, object newValue)
        {
            this.OnLogicalConditionChanged(EventArgs.Empty);
        }

        #endregion

        #region HasValue

        /// <summary>
        /// The key stays private, so only Value_Changed can set HasValue; bindings see it through
        /// HasValueProperty as read-only.
        /// </summary>
        private static DependencyPropertyKey HasValuePropertyKey =
            DependencyProperty.RegisterReadOnly("HasValue",
            typeof(bool),
            typeof(EquationCondition),
            new FrameworkPropertyMetadata((bool)false,
                FrameworkPropertyMetadataOptions.AffectsRender));

        public static DependencyProperty HasValueProperty =
            HasValuePropertyKey.DependencyProperty;

        public bool HasValue
        {
            get
            {
                return (bool)GetValue(HasValueProperty);
            }
            private set
            {
                SetValue(HasValuePropertyKey, value);
            }
        }

        #endregion

        #region Values

        /// <summary>
        /// Starts dirty, so the first read of Values asks the equation for its list.
        /// </summary>
        private bool _valuesDirty = true;

        private System.Collections.Generic.IEnumerable<object> _values;
        public System.Collections.Generic.IEnumerable<object> Values
        {
            get
            {
                // A null list from GetRecentValues keeps the flag dirty and returns an empty
                // array, so every later read asks again until the equation and property give a
                // list.
                if (_valuesDirty)
                {
                    _values = GetRecentValues();
                    if (_values == null)
                    {
                        _valuesDirty = true;
                        _values = new object[0];
                    }
                    else
                    {
                        _valuesDirty = false;
                    }

                    // Raised only when a real list was cached. A listener that reads Values again
                    // from this event gets the cached list and does not recurse.
                    if (!_valuesDirty)
                    {
                        RaisePropertyChanged("Values");
                    }
                }
                return _values;
            }
        }

        /// <summary>
        /// Called by Property_Changed, because the cached list belongs to the previous property.
        /// </summary>
        public void InvalidateValues()
        {
            _valuesDirty = true;
            _values = null;
            RaisePropertyChanged("Values");
        }

        /// <summary>
        /// Returns null when there is no equation or no property, which keeps Values dirty. The
        /// result of GetValues is cast to an object array.
        /// </summary>
        protected virtual System.Collections.Generic.IEnumerable<object> GetRecentValues()
        {
            System.Collections.Generic.IEnumerable<object> ret = null;
            Equation eqn = Equation;
            // Read through GetValueSafe so that Values can be read off the dispatcher thread.
            Property p = GetValueSafe<Property>(PropertyProperty);
            if (eqn != null && p != null)
            {
                ret = (object[])eqn.GetValues(p);
            }
            return ret;
        }

        #endregion

        #region INotifyPropertyChanged Members

        /// <summary>
        /// Handlers are added with CombineUnique and removed with Remove; the event is only
        /// reachable through the INotifyPropertyChanged interface.
        /// </summary>
        private WeakMulticastDelegate _propertyChanged = null;

        event PropertyChangedEventHandler INotifyPropertyChanged.PropertyChanged
        {
            add
            {
                _propertyChanged = WeakMulticastDelegate.CombineUnique(_propertyChanged, value);
            }
            remove
            {
                _propertyChanged = WeakMulticastDelegate.Remove(_propertyChanged, value);
            }
        }

        private void RaisePropertyChanged(string propertyName)
        {
            // The field is copied to a local so that a handler removed during the call cannot null
            // it between the check and the invoke.
            WeakMulticastDelegate d = _propertyChanged;
            if (d != null)
            {
                d.InvokeSafe(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion

        #region Helpers

        /// <summary>
        /// On the owning thread it reads the property directly; on any other thread it reads it
        /// synchronously through the dispatcher. Only a failed cast to T is absorbed, returning
        /// default(T).
        /// </summary>
        protected T GetValueSafe<T>(DependencyProperty property)
        {
            T result = default(T);
            
            try
            {
                if (this.CheckAccess())
                {
                    result = (T)GetValue(property);
                }
                else
                {
                    // Send is the highest dispatcher priority, and Invoke blocks the calling
                    // thread until the dispatcher thread has run the read.
                    result = (T)this.Dispatcher.Invoke(DispatcherPriority.Send, new DispatcherOperationCallback(
                    delegate(object o)
                    {
                        return GetValue(property);
                    }), null);
                }
            }
            catch (InvalidCastException)
            {
                return default(T);
            }
            return result;
        }

        #endregion

        #region LogicalCondition Members

        private WeakMulticastDelegate _logicalConditionChanged = null;

        public event EventHandler LogicalConditionChanged
        {
            add
            {
                _logicalConditionChanged = WeakMulticastDelegate.CombineUnique(_logicalConditionChanged, value);
            }
            remove
            {
                _logicalConditionChanged = WeakMulticastDelegate.Remove(_logicalConditionChanged, value);
            }
        }

        /// <summary>
        /// Raised by the three virtual change hooks, once for each change to Property, Operator or
        /// Value.
        /// </summary>
        protected virtual void OnLogicalConditionChanged(EventArgs e)
        {
            WeakMulticastDelegate d = _logicalConditionChanged;
            if (d != null)
            {
                d.InvokeSafe(this, e);
            }
        }

        /// <summary>
        /// Returns null while HasValue is false, so a condition without a usable value produces no
        /// LogicalCondition. Otherwise the operands are the property first and then the value,
        /// which is the two-operand form the constructor accepts.
        /// </summary>
        public virtual LogicalCondition ToLogicalCondition()
        {
            if (HasValue)
            {
                LogicalCondition lc = new LogicalCondition(Operator);
                lc.Operands.Add(new PropertyCondition(Property));
                lc.Operands.Add(new LeafCondition(Value));
                return lc;
            }
            return null;
        }

        #endregion
        #region ToString

        /// <summary>
        /// Joins the three parts with spaces using each one's own ToString; a missing part leaves
        /// an empty slot.
        /// </summary>
        public override string ToString()
        {
            return string.Format("{0} {1} {2}", Property, Operator, Value);
        }

        #endregion
    }
}
