/*
 * Wraps a TreeView whose node Name holds the segment id as decimal text. Init fills the nodes
 * through Segment.FillTreeView and hooks the selection handler, which raises Click with the id and
 * the node's index among its siblings. GetNode searches depth first by Name. With opt above 0 it
 * also raises GotNode for each visited node. SetFontStd, SetTreeIcons and FindSegment use this
 * with id 0 to visit the whole tree, passing opt 1, 2 and 3, so subscribers decide what each pass
 * does.
 */
using System;
using System.Windows.Forms;

namespace InAdmin
{
    class Tree
    {
        public delegate void NodeClickHandler(long sgtId, long idx);
        public event NodeClickHandler Click;

        public delegate void NodeGetHandler(TreeNode nde, long opt);
        public event NodeGetHandler GotNode;

        public TreeView tcLst;

        private bool isLoaded;

        public void Init(TreeView iTcLst)
        {
            tcLst = iTcLst;
            // Removing the handler before adding it keeps repeated Init calls from attaching it
            // twice.
            tcLst.AfterSelect -= new TreeViewEventHandler(tcLst_AfterSelect);
            tcLst.AfterSelect += new TreeViewEventHandler(tcLst_AfterSelect);
            Segment.FillTreeView(tcLst);
            isLoaded = true;
        }

        public long ActSgtId
        {
            get
            {
                // Before Init this returns 0, as it does when no node is selected.
                if (isLoaded)
                {
                    if (tcLst.SelectedNode != null)
                        return Convert.ToInt32(tcLst.SelectedNode.Name);
                    else
                        return 0;
                }
                else
                    return 0;
            }
            set
            {
                if (isLoaded)
                {
                    // Ids of 0 or below are ignored. An id that is not found makes GetNode return
                    // null, which clears the selection.
                    if (value > 0)
                        tcLst.SelectedNode = GetNode(value);
                }
            }
        }

        public TreeNode GetNode(long sgtId)
        {
            TreeNode rVal = null;
            try
            {
                // Top-level nodes are checked here, and the search recurses with opt 0, so no
                // GotNode events are raised.
                foreach (TreeNode tNde in tcLst.Nodes)
                {
                    if (tNde.Name == sgtId.ToString())
                    {
                        rVal = tNde;
                        break;
                    }
                    rVal = GetNode(tNde, sgtId, 0);
                    if (rVal != null)
                        break;
                }
            }
            catch
            {
                rVal = null;
            }
            return rVal;
        }

        public TreeNode GetNode(TreeNode iNde, long sgtId, long opt)
        {
            TreeNode rVal = null;
            try
            {
                TreeNodeCollection tcNodes;
                if (iNde == null)
                    tcNodes = tcLst.Nodes;
                else
                    tcNodes = iNde.Nodes;

                foreach (TreeNode tNde in tcNodes)
                {
                    if (opt > 0)
                        GotNode(tNde, opt);

                    if (tNde.Name == sgtId.ToString())
                    {
                        rVal = tNde;
                        break;
                    }
                    rVal = GetNode(tNde, sgtId, opt);
                    if (rVal != null)
                        break;
                }
            }
            catch
            {
                rVal = null;
            }
            return rVal;
        }

        public void SetFontStd()
        {
            GetNode(null, 0, 1);
        }

        public void SetTreeIcons()
        {
            GetNode(null, 0, 2);
        }

        public void FindSegment()
        {
            GetNode(null, 0, 3);
        }

        private void tcLst_AfterSelect(object sender, TreeViewEventArgs e)
        {
           // For example, selecting the third child of a node reports index 2.
           Click(Convert.ToInt32(tcLst.SelectedNode.Name), tcLst.SelectedNode.Index);
        }
    }
}
