/*
 * Provides a WPF control that edits an Equation as an OR of AND groups, each group an
 * EquationAndCondition shown through _lstEquation. Setting Equation splits the root condition into
 * groups and fills the first group with default conditions in property order. Reading Equation
 * rebuilds the root Or node from the groups and writes it back into the stored Equation. A context
 * menu of properties adds a condition to a chosen group or to a new one, and delete buttons remove
 * conditions or groups. Every change to the groups or their conditions reaches OnEquationChanged,
 * which refreshes Description and raises the bubbling EquationChanged routed event.
 */
namespace EquationEditor
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Collections.Specialized;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using System.Windows.Data;

    using Zenvito.TD.ServiceReferences;
    using Equations;
    using Equations.Translators;

    /// <summary>
    /// Defines a user control that provides a UI for building <see cref="Equations.Equation"/>.
    /// </summary>
    ///<example> In XAML: <code><EquationEditor:EquationBuilder Equation="{Binding MyEquation}" Grid.Column="0"/></code></example> 
    public partial class EquationBuilder : UserControl
    {
        #region Fields

        // Routed event that is fired when the equation object is changed
        public static RoutedEvent EquationChangedEvent =
            EventManager.RegisterRoutedEvent(
            "EquationChanged",
            RoutingStrategy.Bubble,
            typeof(RoutedEventHandler),
            typeof(EquationBuilder)
        );

        // Setting a description on the EquationBuilder
        private static readonly DependencyPropertyKey DescriptionPropertyKey =
           DependencyProperty.RegisterReadOnly(
            "Description",
            typeof(string),
            typeof(EquationBuilder),
            new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender));

        // Available as a property on the EquationBuilder
        public static readonly DependencyProperty DescriptionProperty =
            DescriptionPropertyKey.DependencyProperty;

        // Can be used to set a custom motif for what conditions should be displayed in the user interface.
        // This is useful if serveral EquationBuilders are used in the same UI and we want different selections of
        // conditions in each one.
        private const string TemplateSelectorKey = "Condition_TemplateSelector";

        /// <summary>
        /// Groups bound to the list; after SetEquation, and after each Delete_Click, it holds at
        /// least one group.
        /// </summary>
        private ObservableCollection<EquationAndCondition> _andList;
        /// <summary>
        /// The Equation given to SetEquation, or a new empty one for null; GetEquation overwrites
        /// its RootCondition on every read.
        /// </summary>
        private Equation _equation;
        /// <summary>
        /// Group that the next menu choice adds to; null makes MenuItem_Clicked create a new group.
        /// </summary>
        private EquationAndCondition _activeEquationAndCondition;

        #endregion

        #region Constructors

        public EquationBuilder()
        {
            InitializeComponent();
            _andList = new ObservableCollection<EquationAndCondition>();
            // Attached before the list becomes the ItemsSource, so every later group change
            // reaches EquationStructure_Changed.
            _andList.CollectionChanged += EquationStructure_Changed;
            this._lstEquation.ItemsSource = _andList;
        }

        #endregion

        #region Events
        public event RoutedEventHandler EquationChanged
        {
            add { AddHandler(EquationChangedEvent, value); }
            remove { RemoveHandler(EquationChangedEvent, value); }
        }

        // Called when the equation is changed in the UI. Updates the description of the equation
        // (Readonly property Description) and raises the EquationChanged event.
        protected virtual void OnEquationChanged(RoutedEventArgs e)
        {
            // Reading Equation runs GetEquation, so this also writes the current groups into the
            // stored Equation before translating it; before any SetEquation it is null and
            // Description is cleared.
            Equation eqn = this.Equation;
            if (eqn != null)
            {
                Description = LogicalTextTranslator.Instance.Translate(eqn);
            }
            else
            {
                Description = null;
            }
            RaiseEvent(e);
        }
        #endregion

        #region Properties

        public Equation Equation
        {
            get
            {

                return GetEquation();
            }
            set
            {
                SetEquation(value);
            }
        }

        public string Description
        {
            get
            {
                return this.GetValue(DescriptionProperty) as string;
            }
            private set
            {
                this.SetValue(DescriptionPropertyKey, value);
            }
        }

        public EquationConditionTemplateSelector TemplateSelector
        {
            get
            {
                var dict = this.Resources;
                if (dict != null)
                {
                    try
                    {
                        // Looks the selector up in this control's own Resources under
                        // TemplateSelectorKey; any exception from the lookup gives null, and
                        // PopulateDefaultAndCondition then falls back to plain Equal conditions.
                        return dict[TemplateSelectorKey] as EquationConditionTemplateSelector;
                    }
                    catch (Exception) //key not found, for example
                    {
                    }
                }
                return null;
            }
            set
            {
                var dict = this.Resources;
                if (dict != null)
                {
                    try
                    {
                        // Writes into this control's Resources under the key the getter reads; an
                        // exception from the write is swallowed and nothing is stored.
                        dict[TemplateSelectorKey] = value;
                    }
                    catch (Exception) //key not found, for example
                    {
                    }
                }
            }
        }

        #endregion

        #region Methods

        // Gets the Equation object from the user interface
        private Equation GetEquation()
        {
            if (_equation != null)
            {
                // The root is an Or node even for a single group. Groups that convert to null, as
                // groups without items do, are left out, so with only such groups the root is an
                // Or with no operands.
                LogicalCondition orEqn = new Equations.LogicalCondition(Equations.LogicalOperator.Or);
                LogicalCondition lc = null;
                foreach (EquationAndCondition eac in _andList)
                {
                    lc = eac.ToLogicalCondition();
                    if (lc != null)
                        orEqn.Operands.Add(lc);
                }
                _equation.RootCondition = orEqn;
            }
            return _equation;
        }

        // Sets the Equation object in the user interface
        private void SetEquation(Equation eqn)
        {
            // A null argument is replaced by a new Equation with an empty name, so _equation is
            // not null after this call.
            if (eqn == null)
                eqn = new Equation(String.Empty);
            IEnumerable<EquationAndCondition> andList = NormalizeEquation(eqn);
            // Clear raises a reset and each Add raises an add; each of these fires EquationChanged,
            // which writes the groups into _equation, so it holds the new equation first and the
            // previous one keeps its conditions.
            _equation = eqn;
            _andList.Clear();
            foreach (EquationAndCondition and in andList)
            {
                _andList.Add(and);
            }
        }

        private IEnumerable<EquationAndCondition> NormalizeEquation(Equation eqn)
        {
            List<EquationAndCondition> andList = new List<EquationAndCondition>();
            // Only a root Or is split: each of its And operands becomes one EquationAndCondition
            // with a condition per operand, and other operands are dropped. Any other root, such
            // as a lone And or a leaf, gives no groups.
            LogicalCondition lgc = eqn.RootCondition as Equations.LogicalCondition;
            if (lgc != null && lgc.Operator == Equations.LogicalOperator.Or)
            {
                EquationAndCondition eac;
                foreach (LogicalCondition andlgc in lgc.Operands)
                {
                    if (andlgc.Operator == Equations.LogicalOperator.And)
                    {
                        eac = new EquationAndCondition();
                        foreach (LogicalCondition leaf in andlgc.Operands)
                        {
                            eac.Items.Add(new EquationCondition(eqn, leaf));
                        }
                        andList.Add(eac);
                    }
                }
            }
            // An empty group is added when nothing was split, so andList[0] exists for the call
            // below.
            if (andList.Count == 0)
                andList.Add(new EquationAndCondition());
            // fill up first OR block with default conditions, if TemplateSelector does not generate one
            PopulateDefaultAndCondition(andList[0], eqn);
            return andList;
        }

        // For the AND condition fills in the default condition and then orders properties by priority.
        private void PopulateDefaultAndCondition(EquationAndCondition eac, Equation eqn)
        {
            if (eac == null || eqn == null)
                return;
            EquationConditionTemplateSelector tSelector = TemplateSelector;
            // Rebuilds the group's items in sorted property order. All existing conditions for a
            // property move over in their current order. A property with none gets a new condition
            // only when TD.DisplayPriorityHelper.GetIsVisibleInSearchSetupByDefault accepts its
            // Priority, and conditions whose property is not in eqn.Properties are dropped. For
            // properties [A, B, C] with only B accepted and a group holding [C1, A1], the result
            // is [A1, new B condition, C1].
            List<Equations.Property> l = new List<Equations.Property>(eqn.Properties);
            l.Sort();
            List<EquationCondition> newecList = new List<EquationCondition>(eac.Items);
            // When the group is already in _andList, as it is from Delete_Click, each Clear and
            // Add here raises EquationChanged.
            eac.Items.Clear();
            bool found;
            EquationCondition ec;
            EquationCondition newEc;
            LogicalCondition lc;
            foreach (Equations.Property p in l)
            {
                found = false;
                for (int i = 0; i < newecList.Count; i++)
                {
                    ec = newecList[i];
                    if (ec.Property == p)
                    {
                        found = true;
                        newecList.RemoveAt(i);
                        eac.Items.Add(ec);
                        // Steps back after RemoveAt so the element that moved into slot i is
                        // compared too.
                        i--;
                    }
                }
                if (!found && TD.DisplayPriorityHelper.GetIsVisibleInSearchSetupByDefault(p.Priority))
                {
                    newEc = null;
                    if (tSelector != null)
                    {
                        // The template selector gets the first chance to build the condition; when
                        // it is missing or returns null, a plain Equal condition on the property
                        // is made instead.
                        newEc = tSelector.GenerateEquationCondition(eqn, p);
                    }
                    if (newEc == null)
                    {
                        lc = new LogicalCondition(Equations.LogicalOperator.Equal);
                        lc.Operands.Add(new PropertyCondition(p));
                        newEc = new EquationCondition(eqn, lc);
                    }
                    if (newEc != null)
                        eac.Items.Add(newEc);
                }
            }
        }

        // Shows the context menu on a mouse click
        private void ShowContextMenu(Button sender)
        {
            ContextMenu cm = new ContextMenu();
            if (_equation != null)
            {
                MenuItem mi = null;
                // Lists the equation's properties in sorted order, limited to those visible by
                // default; with no equation or no such property the menu is not opened.
                List<Equations.Property> properties = new List<Equations.Property>(_equation.Properties); 
                properties.Sort();
                foreach (Equations.Property p in properties)
                {
                    if (TD.DisplayPriorityHelper.GetIsVisibleInSearchSetupByDefault(p.Priority))
                    {
                        mi = GenerateMenuItem(p);
                        if (mi != null)
                            cm.Items.Add(mi);
                    }
                }
            }
            if (cm.Items.Count > 0)
            {
                // A button sender anchors the menu below it; without one the menu opens at the
                // mouse position.
                if (sender != null)
                {
                    cm.PlacementTarget = sender;
                    cm.Placement = PlacementMode.Bottom;
                }
                else
                {
                    cm.Placement = PlacementMode.MousePoint;
                }
                // ContextMenu_Closed later detaches this handler and every item's Click handler
                // and resets _activeEquationAndCondition.
                cm.Closed += ContextMenu_Closed;
                cm.StaysOpen = false;
                cm.IsOpen = true;
            }
        }


        #region Event handlers

        private void AddAndCondition_Click(object sender, RoutedEventArgs e)
        {
            // A null active group tells MenuItem_Clicked to put the chosen condition into a new
            // group.
            _activeEquationAndCondition = null;
            ShowContextMenu(sender as Button);
        }

        private void AddCondition_Click(object sender, RoutedEventArgs e)
        {
            FrameworkElement fe = sender as FrameworkElement;
            // The sender's DataContext becomes the target group; a DataContext of another type
            // leaves it null, which sends the choice to a new group.
            _activeEquationAndCondition = fe.DataContext as EquationAndCondition;
            ShowContextMenu(sender as Button);
        }

        private void Delete_Click(object sender, RoutedEventArgs e)
        {
            Button bt = sender as Button;
            if (bt != null)
            {
                // CommandParameter holds either one condition or a whole group; for a condition,
                // only the first group that contains it is changed, and that group is removed if
                // it becomes empty.
                object parameter = bt.CommandParameter;
                if (parameter is EquationCondition)
                {
                    EquationCondition condition = parameter as EquationCondition;
                    for (int i = 0; i < _andList.Count; i++)
                    {
                        EquationAndCondition eac = _andList[i];
                        if (eac.Items.Contains(condition))
                        {
                            eac.Items.Remove(condition);
                            if (eac.Items.Count == 0)
                            {
                                _andList.RemoveAt(i);
                            }
                            break;
                        }
                    }
                }
                else if (parameter is EquationAndCondition)
                {
                    _andList.Remove(parameter as EquationAndCondition);
                }
                // At least one group remains afterwards, and an empty first group is refilled with
                // defaults; PopulateDefaultAndCondition does nothing while _equation is null.
                if (_andList.Count == 0)
                    _andList.Add(new EquationAndCondition());
                if (_andList[0].Items.Count == 0)
                    PopulateDefaultAndCondition(_andList[0], _equation);
            }
        }

        // Creates an EquationCondition for the property of the clicked menu item and adds it
        // to the active EquationAndCondition, or to a new EquationAndCondition if none is active.
        private void MenuItem_Clicked(object sender, RoutedEventArgs e)
        {
            MenuItem menu = sender as MenuItem;
            if (menu != null)
            {
                if (menu.Tag is Equations.Property)
                {
                    {
                        LogicalCondition lc = new Equations.LogicalCondition(Equations.LogicalOperator.Equal);
                        lc.Operands.Add(new PropertyCondition(menu.Tag as Equations.Property));
                        EquationCondition ec = new EquationCondition(_equation, lc);
                        if (_activeEquationAndCondition != null)
                        {
                            _activeEquationAndCondition.Items.Add(ec);
                        }
                        else
                        {
                            // The new group is added to _andList before the condition, so
                            // EquationStructure_Changed has already subscribed to it and adding
                            // the condition also raises EquationChanged.
                            EquationAndCondition eac = new EquationAndCondition();
                            _andList.Add(eac);
                            eac.Items.Add(ec);
                        }
                    }
                }
            }
        }

        private void ContextMenu_Closed(object sender, RoutedEventArgs e)
        {
            ContextMenu cm = sender as ContextMenu;
            if (cm != null)
            {
                // Removes the handlers attached in ShowContextMenu and GenerateMenuItem and
                // empties the menu; the active group is reset even when the sender is not a
                // ContextMenu.
                cm.Closed -= ContextMenu_Closed;
                foreach (MenuItem mi in cm.Items)
                {
                    mi.Click -= MenuItem_Clicked;
                }
                cm.Items.Clear();
                cm = null;
            }
            _activeEquationAndCondition = null;
        }
        #endregion

        #region Event handlers for change events

        // In case any of the And operations in the UI is modified
        private void EquationStructure_Changed(object sender, NotifyCollectionChangedEventArgs e)
        {
            IList<EquationAndCondition> oc = sender as IList<EquationAndCondition>;
            if (oc != null)
            {
                // Mirrors EquationAndCondition.Items_Changed one level up: added groups are
                // subscribed and removed ones unsubscribed. For any other action every current
                // group is resubscribed, unsubscribing first so no group gets the handler twice.
                switch (e.Action)
                {
                    case NotifyCollectionChangedAction.Add:
                        foreach (EquationAndCondition addedItms in e.NewItems)
                        {
                            addedItms.LogicalConditionChanged += EquationValue_Changed;
                        }
                        break;
                    case NotifyCollectionChangedAction.Remove:
                        foreach (EquationAndCondition addedItms in e.OldItems)
                        {
                            addedItms.LogicalConditionChanged -= EquationValue_Changed;
                        }
                        break;
                    default:
                        foreach (EquationAndCondition addedItms in oc)
                        {
                            addedItms.LogicalConditionChanged -= EquationValue_Changed;
                            addedItms.LogicalConditionChanged += EquationValue_Changed;
                        }
                        break;
                }
            }
            // Raised after every structural change, so SetEquation's Clear and each Add, as well
            // as deletions, refresh Description.
            OnEquationChanged(new RoutedEventArgs(EquationChangedEvent, this));
        }

        private void EquationValue_Changed(object sender, EventArgs e)
        {
            // Receives the forwarded LogicalConditionChanged of any subscribed group, so edits to
            // single conditions also refresh Description and raise EquationChanged.
            OnEquationChanged(new RoutedEventArgs(EquationChangedEvent, this));
        }

        #endregion Event handlers for change events

        // Generates a menu item from an equation propert that is given as a parameter
        private MenuItem GenerateMenuItem(Equations.Property property)
        {
            MenuItem res = new MenuItem();

            res.Header = property.Name;
            // The Tag carries the Property that MenuItem_Clicked reads back to build the
            // condition.
            res.Tag = property;
            res.Click += MenuItem_Clicked;

            return res;
        }

        #endregion
    }
}
