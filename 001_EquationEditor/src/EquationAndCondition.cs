/*
 * Represents one AND group of an equation as a WPF dependency object whose read-only Items
 * collection holds EquationCondition entries. The constructor attaches Items_Changed to the
 * collection. That handler sets each condition's Parent, subscribes to its LogicalConditionChanged
 * and then raises this object's own LogicalConditionChanged, so any edit inside the group reaches
 * the owner as one event. ToLogicalCondition turns the items into an And node, and ToString
 * renders that node as text. Setting ShowEmptyItems to false moves conditions without a value out
 * of Items into a position map, and setting it back to true reinserts them.
 */
namespace EquationEditor
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Collections.Specialized;
    using System.Windows;

    using Equations;
    using Equations.Translators;

    using Zenvito.Common;

    /// <summary>
    /// Defines the equation AndCondition as collection of <see cref="EquationCondition"/>
    /// </summary>
    public class EquationAndCondition : DependencyObject
    {
        #region Fields

        /// <summary>
        /// Registered read-only, so only this class can replace the collection, through this key
        /// and the private Items setter; outside code reads it through ItemsProperty and changes
        /// its contents.
        /// </summary>
        private static DependencyPropertyKey ItemsPropertyKey = DependencyProperty
                             .RegisterReadOnly(
                             "Items",
                             typeof(IList<EquationCondition>),
                             typeof(EquationAndCondition),
                             new FrameworkPropertyMetadata(
                                                       null,
                                                       FrameworkPropertyMetadataOptions.AffectsMeasure
                                                       | FrameworkPropertyMetadataOptions.AffectsArrange
                                                       | FrameworkPropertyMetadataOptions.AffectsRender));

        public static DependencyProperty ItemsProperty = ItemsPropertyKey.DependencyProperty;

        /// <summary>
        /// Defaults to true, so all conditions are shown until it is set to false;
        /// ShowEmptyItems_Changed runs only when the effective value changes.
        /// </summary>
        public static DependencyProperty ShowEmptyItemsProperty = DependencyProperty
                                      .Register(
                                      "ShowEmptyItems",
                                      typeof(Boolean),
                                      typeof(EquationAndCondition),
                                      new FrameworkPropertyMetadata(
                                                                true,
                                                                FrameworkPropertyMetadataOptions.AffectsMeasure
                                                                | FrameworkPropertyMetadataOptions.AffectsArrange
                                                                | FrameworkPropertyMetadataOptions.AffectsRender
                                                                | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                new PropertyChangedCallback(ShowEmptyItems_Changed)));

        /// <summary>
        /// Maps each hidden condition's index in the list before hiding to the condition; null
        /// whenever ShowEmptyItems is true.
        /// </summary>
        private Dictionary<int, EquationCondition> _hiddenMap;

        private WeakMulticastDelegate _logicalConditionChanged;

        #endregion Fields
        
        #region Constructors

        public EquationAndCondition()
        {
            // The handler is attached before the collection is stored, so every later add, remove
            // or reset of Items runs Items_Changed.
            ObservableCollection<EquationCondition> oc = new ObservableCollection<EquationCondition>();
            oc.CollectionChanged += new NotifyCollectionChangedEventHandler(Items_Changed);
            this.Items = oc;
        }

        #endregion Constructors

        #region Events

        public event EventHandler LogicalConditionChanged
        {
            add
            {
                this._logicalConditionChanged = WeakMulticastDelegate.CombineUnique(this._logicalConditionChanged, value);
            }
            remove
            {
                this._logicalConditionChanged = WeakMulticastDelegate.Remove(this._logicalConditionChanged, value);
            }
        }

        #endregion Events

        #region Properties

        public IList<EquationCondition> Items
        {
            get
            {
                return this.GetValue(ItemsProperty) as IList<EquationCondition>;
            }
            private set
            {
                this.SetValue(ItemsPropertyKey, value);
            }
        }

        public Boolean ShowEmptyItems
        {
            get
            {
                return (Boolean)GetValue(ShowEmptyItemsProperty);
            }
            set
            {
                SetValue(ShowEmptyItemsProperty, value);
            }
        }

        #endregion Properties

        #region Methods

        /// <summary>
        /// Returns null for a group with no items; otherwise the And node becomes the root of a
        /// temporary Equation, since LogicalTextTranslator.Translate takes an Equation.
        /// </summary>
        public override string ToString()
        {
            LogicalCondition lc = ToLogicalCondition();
            if (lc != null)
            {
                Equation eq = new Equation("NULL");
                eq.RootCondition = lc;
                return LogicalTextTranslator.Instance.Translate(eq);
            }
            return null;
        }

        public LogicalCondition ToLogicalCondition()
        {
            // An empty group gives null, but a group whose items all convert to null still gives
            // an And node with no operands, which GetEquation then keeps as an operand.
            if (Items.Count == 0)
                return null;
            LogicalCondition and = new Equations.LogicalCondition(Equations.LogicalOperator.And);
            LogicalCondition lc = null;
            foreach (EquationCondition ec in Items)
            {
                lc = ec.ToLogicalCondition();
                if (lc != null)
                    and.Operands.Add(lc);
            }
            return and;
        }

        /// <summary>
        /// Shows or hides empty items.
        /// </summary>
        private static void ShowEmptyItems_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            EquationAndCondition eac = sender as EquationAndCondition;
            if (eac != null)
            {
                if (eac.ShowEmptyItems)
                {
                    // remove from hidden list
                    if (eac._hiddenMap != null)
                    {
                        foreach (KeyValuePair<int, EquationCondition> kvp in eac._hiddenMap)
                        {
                            // Keys are positions from before hiding, so a key past the current end
                            // is appended and any other is inserted there; for hidden A at 0 and C
                            // at 2 with Items [B], Insert(0, A) then Insert(2, C) give [A, B, C]
                            // when the entries are read in that order.
                            if (kvp.Key > eac.Items.Count)
                                eac.Items.Add(kvp.Value);
                            else 
                                eac.Items.Insert(kvp.Key, kvp.Value);
                        }
                        // Each reinsertion runs Items_Changed, which sets Parent again and
                        // resubscribes to the condition.
                        eac._hiddenMap.Clear();
                    }
                    eac._hiddenMap = null;
                }
                else
                {
                    // hide them
                    eac._hiddenMap = new Dictionary<int, EquationCondition>();
                    // i counts positions in the list as it was before hiding. It advances on every
                    // pass, including the repeated pass at the same j after a removal, while j
                    // steps back so the item that moved into slot j is checked; for [A empty, B, C
                    // empty], A is stored under 0 and C under 2.
                    int i = 0;
                    for (int j = 0; j < eac.Items.Count; j++)
                    {
                        if (!eac.Items[j].HasValue)
                        {
                            eac._hiddenMap.Add(i, eac.Items[j]);
                            // RemoveAt raises a Remove notification, so Items_Changed clears the
                            // hidden condition's Parent, unsubscribes from it and raises
                            // LogicalConditionChanged.
                            eac.Items.RemoveAt(j);
                            j--;
                        }
                        i++;
                    }
                }
            }
        }

        protected virtual void OnLogicalConditionChanged(EventArgs e)
        {
            // The field is read once, so the null check and the call use the same delegate.
            WeakMulticastDelegate d = _logicalConditionChanged;
            if (d != null)
                d.InvokeSafe(this, e);
        }

        private void Items_Changed(object sender, NotifyCollectionChangedEventArgs e)
        {
            IList<EquationCondition> oc = sender as IList<EquationCondition>;
            if (oc != null)
            {
                switch (e.Action)
                {
                    case NotifyCollectionChangedAction.Add:
                        foreach (EquationCondition addedItms in e.NewItems)
                        {
                            addedItms.Parent = this;
                            addedItms.LogicalConditionChanged += LogicalCondition_Changed;
                        }
                        break;
                    case NotifyCollectionChangedAction.Remove:
                        foreach (EquationCondition addedItms in e.OldItems)
                        {
                            addedItms.Parent = null;
                            addedItms.LogicalConditionChanged -= LogicalCondition_Changed;
                        }
                        break;
                    default:
                        // For Reset, Replace and Move the whole current list is walked instead of
                        // the event's item lists; unsubscribing before subscribing keeps an
                        // already attached item from getting the handler twice.
                        foreach (EquationCondition addedItms in oc)
                        {
                            addedItms.Parent = this;
                            addedItms.LogicalConditionChanged -= LogicalCondition_Changed;
                            addedItms.LogicalConditionChanged += LogicalCondition_Changed;
                        }
                        break;
                }
            }
            // Raised for every kind of collection change, including those made by
            // ShowEmptyItems_Changed, so subscribers such as EquationBuilder.EquationValue_Changed
            // see each one.
            OnLogicalConditionChanged(EventArgs.Empty);
        }

        /// <summary>
        /// Propagates value changed event from inner <see cref="EquationCondition"/> to the EquationBuilder level.
        /// </summary>
        /// <param name="sender"><see cref="EquationCondition"/> instance.</param>
        private void LogicalCondition_Changed(object sender, EventArgs e)
        {
            OnLogicalConditionChanged(e);
        }

        #endregion Methods
    }
}
