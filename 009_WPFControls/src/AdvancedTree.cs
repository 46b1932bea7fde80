using System;
using System.Windows.Controls;
using System.Windows;

namespace WPFControls
{
    /// <summary>
    /// Tree view that lets listeners veto a selection change; a vetoed change is undone by
    /// reselecting the last accepted item.
    /// </summary>
    public class AdvancedTree : TreeView
    {
        public static RoutedEvent PreviewSelectedItemChangedEvent;
        public static RoutedEvent SelectionCancelledEvent;

        static AdvancedTree()
        {
            PreviewSelectedItemChangedEvent = EventManager.RegisterRoutedEvent("PreviewSelectedItemChanged", RoutingStrategy.Direct, typeof(RoutedPropertyChangedEventHandler<Object>), typeof(AdvancedTree));
            SelectionCancelledEvent = EventManager.RegisterRoutedEvent("SelectionCancelled", RoutingStrategy.Direct, typeof(RoutedEventHandler), typeof(AdvancedTree));
        }
        public event RoutedPropertyChangedEventHandler<Object> PreviewSelectedItemChanged
        {
            add { AddHandler(PreviewSelectedItemChangedEvent, value); }
            remove { RemoveHandler(PreviewSelectedItemChangedEvent, value); }
        }

        public event RoutedEventHandler SelectionCancelled
        {
            add { AddHandler(SelectionCancelledEvent, value); }
            remove { RemoveHandler(SelectionCancelledEvent, value); }
        }

        /// <summary>
        /// Height of one tree row, set in 041's XAML; the tree's style binds its items' Height to it.
        /// </summary>
        public static readonly DependencyProperty ItemHeightProperty = DependencyProperty.Register("ItemHeight", typeof(double), typeof(AdvancedTree), new FrameworkPropertyMetadata(double.NaN));

        public double ItemHeight
        {
            get { return (double)GetValue(ItemHeightProperty); }
            set { SetValue(ItemHeightProperty, value); }
        }

        private object selectedItem = null;

        protected override void OnSelectedItemChanged(RoutedPropertyChangedEventArgs<Object> e)
        {
            try
            {
                // Reselecting the accepted item raises SelectionCancelled instead of a preview,
                // and focus is taken back.
                if (e.NewValue == selectedItem)
                {
                    this.Focus();
                    this.RaiseEvent(new RoutedEventArgs(SelectionCancelledEvent));
                }
                else
                {
                    // Listeners veto by setting Handled on these args; both events use Direct
                    // routing, so only handlers on this control see them.
                    RoutedPropertyChangedEventArgs<Object> previewArgs = new RoutedPropertyChangedEventArgs<Object>(e.OldValue, e.NewValue, PreviewSelectedItemChangedEvent);
                    this.RaiseEvent(previewArgs);
                    if (previewArgs.Handled)
                    {
                        // User has cancelled selection. Restore the original selection by finding the treeviewitem in the visual tree and setting IsSelected to true
                        // It's important that we do it only when the treeview has had a chance to update its layout, so the item is looked up
                        // in the visual tree once the next LayoutUpdated event is raised

                        EventHandler LayoutUpdated = null;
                        // The handler removes itself first, so the restore runs once, on the first
                        // layout pass after the veto.
                        LayoutUpdated = delegate
                        {
                            this.LayoutUpdated -= LayoutUpdated;
                            // The field still holds the last accepted item, since a veto never
                            // updates it; a null field or an item with no generated row leaves
                            // nothing reselected.
                            TreeViewItem treeViewItem = this.ContainerFromItem(this.selectedItem);
                            if (treeViewItem != null)
                                treeViewItem.IsSelected = true;
                        };

                        this.LayoutUpdated += LayoutUpdated;                       
                    }
                    else
                    {
                        // Updated before the base call, so a selection change raised during that
                        // call compares against the new item.
                        this.selectedItem = this.SelectedItem;
                        base.OnSelectedItemChanged(e);
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are reported and swallowed, so a failing handler leaves the selection as
                // it is.
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex);
            }
        }
    }
}
