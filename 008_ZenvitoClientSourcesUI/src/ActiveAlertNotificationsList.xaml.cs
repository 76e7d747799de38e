using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using Zenvito.Client.Sources.Data.CommonChannelDataTransforms;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// A list control that renders active alerts.
    /// </summary>
    public partial class ActiveAlertNotificationsList : UserControl, IDataTransactionItemHandler
    {
        #region Constructor
        /// <summary>
        /// Constructor - initializes visual...
        /// </summary>
        public ActiveAlertNotificationsList()
        {
            InitializeComponent();
        }
        #endregion
        
        #region IDataTransactionItemHandler Implementation
        /// <summary>
        /// Handles the ClientAction DataTransactionItem
        /// </summary>
        /// <param name="action">
        /// A ClientAction descriptor DataTransactionItem
        /// </param>
        public void HandleClientAction(DataTransactionItem action)
        {
        }
        #endregion

        #region IDataListHandler Methods
        /// <summary>
        /// Updates the UI in response to PrimaryList.CurrentIndex changes.
        /// </summary>
        /// <param name="list">
        /// The data collection that caused the update.
        /// </param>
        /// <param name="currentIndex">
        /// The current index property of the data collection
        /// </param>
        public void OnCurrentIndexChanged(DataTransactionItemCollection list, int currentIndex)
        {
            // The index is applied only when the view already holds that many rows, so an index
            // from a list the view has not caught up with is ignored.
            if (_aaItemsList.Items.Count > currentIndex)
            {
                _aaItemsList.SelectedIndex = currentIndex;
                _aaItemsList.ScrollIntoView(_aaItemsList.SelectedItem);
            }
        }

        /// <summary>
        /// Updates the UI in response to PrimaryList.Changed events.
        /// </summary>
        /// <param name="list">
        /// The data collection that caused the update.
        /// </param>
        /// <param name="e">
        /// Change event arguments describing the change.
        /// </param>
        public void OnListChanged(DataTransactionItemCollection list, ListChangedEventArgs e)
        {
            try
            {
                // A null source list leaves the view as it is.
                if (list == null)
                    return;

                switch (e.ListChangedType)
                {
                    case ListChangedType.ItemAdded:
                        if (list.Count > 0)
                        {
                            ListViewItem lvItem = new ListViewItem();
                            // A newly added row is assumed to be the last element of the list, and
                            // the ItemAdded index is not used.
                            lvItem.Content = list[list.Count - 1];
                            _aaItemsList.Items.Add(lvItem);
                            _aaItemsList.ScrollIntoView(lvItem);
                            _aaItemsList.SelectedItem = lvItem;
                        }
                        break;

                    case ListChangedType.ItemDeleted:
                        if (_aaItemsList.Items.Count > 0)
                        {
                            // A deletion always removes the oldest row at the top, which assumes
                            // the list drops items from the front.
                            _aaItemsList.Items.RemoveAt(0);
                        }
                        break;

                    case ListChangedType.Reset:
                        // A reset rebuilds every row from the list and selects the last one, if the
                        // list is not empty.
                        _aaItemsList.Items.Clear();
                        ListViewItem last = null;
                        for (int i = 0; i < list.Count; i++)
                        {
                            last = new ListViewItem();
                            last.Content = list[i];
                            _aaItemsList.Items.Add(last);
                        }
                        if (last != null)
                        {
                            _aaItemsList.ScrollIntoView(last);
                            _aaItemsList.SelectedItem = last;
                        }
                        break;
                }
            }
            catch (System.Exception)
            {
            }
        }
        #endregion
    }
}
