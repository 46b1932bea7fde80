/*
 * Finds the TreeViewItem row generated for a data item at any depth of a TreeView. The public
 * method first asks the tree's own generator, which covers top-level items only. If that fails, it
 * walks the realized rows depth-first and asks each row's generator in turn. Any exception is
 * passed to the error reporter, and null is returned.
 */
using System;
using System.Windows.Controls;

namespace WPFControls
{
    public static class TreeViewExtensions
    {
        public static TreeViewItem ContainerFromItem(this TreeView treeView, object item)
        {
            try
            {
                // A null item gives null right away.
                if (item == null)
                    return null;

                TreeViewItem container = (TreeViewItem)treeView.ItemContainerGenerator.ContainerFromItem(item);
                // Used only when the item is not a top-level row.
                if (container == null)
                    container = ContainerFromItem(treeView.ItemContainerGenerator, treeView.Items, item);

                return container;
            }
            catch (Exception ex)
            {
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex);
                return null;
            }
        }

        private static TreeViewItem ContainerFromItem(ItemContainerGenerator parentItemContainerGenerator, ItemCollection itemCollection,  object item)
        {
            try
            {
                foreach (Object o in itemCollection)
                {
                    // An item at this level may have no generated row; a collapsed or
                    // virtualized parent gives null here and is skipped.
                    TreeViewItem parentContainer = (TreeViewItem)parentItemContainerGenerator.ContainerFromItem(o);
                    if (parentContainer == null)
                        continue;
                    // Checks this row's direct children before searching its whole subtree, then
                    // moves on to the next sibling.
                    TreeViewItem child = (TreeViewItem)parentContainer.ItemContainerGenerator.ContainerFromItem(item);

                    if (child != null)
                        return child;

                    TreeViewItem descendantChild = ContainerFromItem(parentContainer.ItemContainerGenerator, parentContainer.Items, item);
                    if (descendantChild != null)
                        return descendantChild;
                }

                // Reached when no generated row holds the item.
                return null;
            }
            catch (Exception ex)
            {
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex);
                return null;
            }
        }
    }
}
