// Stand-in for Infragistics.Win.UltraWinTree (Infragistics WinForms suite): UltraTree is a WinForms
// TreeView and its nodes are TreeNodes with a key.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
    public class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(UltraTreeNode node) { TreeNode = node; }
        public UltraTreeNode TreeNode { get; }
    }

    public delegate void AfterNodeChangedEventHandler(object sender, NodeEventArgs e);

    /// <summary>A node: a TreeNode whose Name is its key.</summary>
    public class UltraTreeNode : TreeNode
    {
        public UltraTreeNode() { }
        public UltraTreeNode(string key) { Name = key ?? ""; }
        public UltraTreeNode(string key, string text) : base(text) { Name = key ?? ""; }

        public string Key { get { return Name; } set { Name = value ?? ""; } }
        public new TreeNodesCollection Nodes { get { return new TreeNodesCollection(base.Nodes); } }
        public bool HasNodes { get { return base.Nodes.Count > 0; } }
        public new UltraTreeNode Parent { get { return base.Parent as UltraTreeNode; } }
        public bool Expanded { get { return IsExpanded; } set { if (value) Expand(); else Collapse(); } }
        /// <summary>
        /// Visible and Enabled are only kept here, so a node set to false still shows and can be
        /// selected, unlike Infragistics, where a node that is not visible is not shown.
        /// </summary>
        public bool Visible { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public bool Selected { get { return IsSelected; } set { if (value && TreeView != null) TreeView.SelectedNode = this; } }
        /// <summary>
        /// An Indeterminate value is stored as Unchecked here because a TreeNode has only a checked
        /// flag, unlike Infragistics, where a node can hold a three-state check.
        /// </summary>
        public CheckState CheckedState { get { return Checked ? CheckState.Checked : CheckState.Unchecked; } set { Checked = value == CheckState.Checked; } }
        public Appearance Appearance { get; set; } = new Appearance();

        /// <summary>The texts from the root down to this node, joined by the tree's separator.</summary>
        public new string FullPath
        {
            get
            {
                string separator = TreeView?.PathSeparator ?? "\\";
                return Parent == null ? Text : Parent.FullPath + separator + Text;
            }
        }
    }

    public class TreeNodesCollection : IEnumerable<UltraTreeNode>
    {
        private readonly TreeNodeCollection nodes;

        internal TreeNodesCollection(TreeNodeCollection nodes) { this.nodes = nodes; }

        public int Count { get { return nodes.Count; } }
        public UltraTreeNode this[int index] { get { return (UltraTreeNode)nodes[index]; } }
        public UltraTreeNode this[string key] { get { return (UltraTreeNode)nodes.Find(key, false).FirstOrDefault(); } }
        public bool Exists(string key) { return nodes.ContainsKey(key); }
        public UltraTreeNode Add(string key, string text) { return Add(new UltraTreeNode(key, text)); }
        public UltraTreeNode Add(string text) { return Add(new UltraTreeNode(null, text)); }
        public UltraTreeNode Add(UltraTreeNode node) { nodes.Add(node); return node; }
        public void AddRange(UltraTreeNode[] range) { nodes.AddRange(range); }
        public void Remove(UltraTreeNode node) { nodes.Remove(node); }
        public void Clear() { nodes.Clear(); }
        public IEnumerator<UltraTreeNode> GetEnumerator() { return nodes.Cast<UltraTreeNode>().ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The tree: a TreeView of UltraTreeNodes.</summary>
    public class UltraTree : TreeView, ISupportInitialize
    {
        public new TreeNodesCollection Nodes { get { return new TreeNodesCollection(base.Nodes); } }

        public UltraTreeNode ActiveNode { get { return SelectedNode as UltraTreeNode; } set { SelectedNode = value; } }
        public new UltraTreeNode SelectedNode { get { return base.SelectedNode as UltraTreeNode; } set { base.SelectedNode = value; } }

        public UltraTreeNode GetNodeFromPoint(Point point) { return GetNodeAt(point) as UltraTreeNode; }
        public UltraTreeNode GetNodeFromPoint(int x, int y) { return GetNodeFromPoint(new Point(x, y)); }

        /// <summary>The node with the given key anywhere in the tree, or Nothing.</summary>
        public UltraTreeNode GetNodeByKey(string key) { return base.Nodes.Find(key, true).FirstOrDefault() as UltraTreeNode; }

        public new event AfterNodeChangedEventHandler AfterCheck;
        public event AfterNodeChangedEventHandler AfterActivate;

        protected override void OnAfterCheck(TreeViewEventArgs e)
        {
            base.OnAfterCheck(e);
            AfterCheck?.Invoke(this, new NodeEventArgs(e.Node as UltraTreeNode));
        }

        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            base.OnAfterSelect(e);
            AfterActivate?.Invoke(this, new NodeEventArgs(e.Node as UltraTreeNode));
        }

        public bool UseAppStyling { get; set; } = true;
        public Appearance Appearance { get; set; } = new Appearance();

        public void BeginInit() { }
        public void EndInit() { }
    }
}
