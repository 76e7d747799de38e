using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using Zenvito.Client.Sources;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Interaction logic for iOmniscientNotificationsList.xaml
    /// </summary>
    public partial class iOmniscientNotificationsList : UserControl, IDataTransactionItemHandler
    {
        /// <summary>
        /// iOmniscientNotificationsList control constructor
        /// </summary>
        public iOmniscientNotificationsList()
        {
            InitializeComponent();
        }

        #region IDataTransactionItemHandler Members

        /// <summary>
        /// Handle data item client action
        /// </summary>
        /// <param name="action">Data item client action</param> 
        public void HandleClientAction(DataTransactionItem action)
        {
        }

        /// <summary>
        /// Handle property 'CurrentIndex' for rendered data transactions
        /// </summary>
        /// <param name="list">Data transaction list</param>
        /// <param name="currentIndex">Current index</param> 
        public void OnCurrentIndexChanged(DataTransactionItemCollection list, int currentIndex)
        {
            // Indices at or past the end are ignored, so a position the list box has not caught up
            // with yet leaves the selection unchanged.
            if (this._dataItemList.Items.Count > currentIndex)
            {
                this._dataItemList.SelectedIndex = currentIndex;
                this._dataItemList.ScrollIntoView(this._dataItemList.SelectedItem);
            }
        }

        /// <summary>
        /// Handle collection 'ListChanged' for rendered data transactions
        /// </summary>
        /// <param name="list">Data transaction list</param>
        /// <param name="e">List change information</param> 
        public void OnListChanged(DataTransactionItemCollection list, ListChangedEventArgs e)
        {
            try
            {
                // A missing source list is ignored; an empty one is still applied so that clearing
                // the source also clears the entries on screen.
                if (list == null)
                    return;
                switch (e.ListChangedType)
                {
                    case ListChangedType.ItemAdded:

                        ListBoxItem item = new ListBoxItem();
                        item.ContentTemplate = this.Resources["DataItemTemplate"] as DataTemplate;
                        // ItemAdded is taken to mean an append: the last source element is shown,
                        // not the element at the reported index.
                        item.Content = list[list.Count - 1];
                        this._dataItemList.Items.Add(item);
                        this._dataItemList.ScrollIntoView(item);
                        this._dataItemList.SelectedItem = item;
                        break;

                    case ListChangedType.ItemDeleted:

                        // ItemDeleted always drops the oldest entry, so this only stays in step if
                        // the source removes from the front.
                        if (this._dataItemList.Items.Count > 0)
                            this._dataItemList.Items.RemoveAt(0);
                        break;

                    case ListChangedType.Reset:
                        
                        this._dataItemList.Items.Clear();
                        ListBoxItem itemReset = null;
                        for (int i = 0; i < list.Count; i++)
                        {
                            itemReset = new ListBoxItem();
                            itemReset.ContentTemplate = this.Resources["DataItemTemplate"] as DataTemplate;
                            itemReset.Content = list[i];
                            this._dataItemList.Items.Add(itemReset);
                        }
                        // After a rebuild the last entry is selected and scrolled into view,
                        // matching the behaviour of ItemAdded.
                        this._dataItemList.ScrollIntoView(itemReset);
                        this._dataItemList.SelectedItem = itemReset;
                        break;
                }
            }
            catch (Exception)
            {

            }

        }

        #endregion
    }
}
