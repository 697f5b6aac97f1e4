// Stand-in for the commercial tree view control (namespace PureComponents.TreeView) used by
// formGroupCompanySelector, built on the Windows Forms TreeView.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace PureComponents.TreeView
{
    /// <summary>The key is stored only; the stand-in neither checks nor needs one.</summary>
    public static class Licensing
    {
        public static string RunTimeLicenseKey { get; set; }
    }

    public delegate void NodeEventHandler(Node node);

    /// <summary>
    /// A tree of <see cref="Node"/>s with check boxes, node tooltips and flags (a letter in a coloured
    /// circle or square drawn after the node's text).
    /// </summary>
    public class TreeView : System.Windows.Forms.TreeView, ISupportInitialize
    {
        public TreeView() { DrawMode = TreeViewDrawMode.OwnerDrawText; }

        public new NodeCollection Nodes => new NodeCollection(base.Nodes);

        public new Node SelectedNode { get => base.SelectedNode as Node; set => base.SelectedNode = value; }

        /// <summary>Raised after a node's Checked changed, by the user or by code.</summary>
        public event NodeEventHandler AfterNodeCheck;

        public void BeginInit() => BeginUpdate();
        public void EndInit() => EndUpdate();

        /// <summary>Nothing to do: the stand-in keeps no node keys.</summary>
        public void ClearNodeKeys() { }

        /// <summary>Whether node tooltips are shown.</summary>
        public bool Tooltips { get => ShowNodeToolTips; set => ShowNodeToolTips = value; }

        /// <summary>Whether the flags of nodes with FlagVisible are drawn.</summary>
        public bool Flags { get; set; } = true;

        // Settings the designer sets; kept only.
        public bool AllowAdding { get; set; }
        public bool AllowArranging { get; set; }
        public bool AllowDeleting { get; set; }
        public bool AllowEditing { get; set; }
        public bool AutoDragDrop { get; set; }
        public bool ContextMenuArranging { get; set; }
        public bool ContextMenuEditing { get; set; }
        public bool ContextMenuXmlOperations { get; set; }
        public ContextMenuStrings ContextMenuStrings { get; set; } = new ContextMenuStrings();
        public bool ExpandOnDblClick { get; set; } = true;
        public bool Multiline { get; set; }
        public bool NodeAutoNumbering { get; set; }
        public SelectionMode SelectionMode { get; set; }
        public TreeViewStyle Style { get; set; } = new TreeViewStyle();
        public int TooltipPopDelay { get; set; }

        protected override void OnBeforeCheck(TreeViewCancelEventArgs e)
        {
            // A node whose check box is hidden can't be checked by the user.
            if (e.Node is Node node && !node.CheckBoxVisible && e.Action != TreeViewAction.Unknown) e.Cancel = true;
            base.OnBeforeCheck(e);
        }

        protected override void OnAfterCheck(TreeViewEventArgs e)
        {
            base.OnAfterCheck(e);
            if (e.Node is Node node) AfterNodeCheck?.Invoke(node);
        }

        protected override void OnDrawNode(DrawTreeNodeEventArgs e)
        {
            // Mono draws a selected node's text in the highlight text colour with no highlight behind
            // it, so the selected node's text is drawn here, on the highlight.
            bool selected = (e.State & TreeNodeStates.Selected) != 0 && (Focused || !HideSelection);
            e.DrawDefault = !selected;
            base.OnDrawNode(e);
            if (!(e.Node is Node node) || e.Bounds.IsEmpty) return;
            var g = e.Graphics;
            if (selected)
            {
                g.FillRectangle(SystemBrushes.Highlight, e.Bounds);
                TextRenderer.DrawText(g, node.Text, node.NodeFont ?? Font, e.Bounds, SystemColors.HighlightText,
                    TextFormatFlags.VerticalCenter | TextFormatFlags.NoPrefix | TextFormatFlags.NoPadding);
                if (Focused) ControlPaint.DrawFocusRectangle(g, e.Bounds);
            }
            if (CheckBoxes && !node.CheckBoxVisible)
            {
                // Cover the check box, which lies left of the image (if any) and the text.
                int x = e.Bounds.X - (ImageList != null ? ImageList.ImageSize.Width + 3 : 0) - 19;
                using (var b = new SolidBrush(BackColor)) g.FillRectangle(b, x, e.Bounds.Y, 18, e.Bounds.Height);
            }
            if (Flags && node.FlagVisible && !string.IsNullOrEmpty(node.Flag.Data))
            {
                int size = e.Bounds.Height - 2;
                var r = new Rectangle(e.Bounds.Right + 3, e.Bounds.Y + 1, size, size);
                using (var b = new SolidBrush(node.Flag.Color))
                {
                    if (node.Flag.FlagStyle == NodeFlagStyle.Circle) g.FillEllipse(b, r); else g.FillRectangle(b, r);
                }
                TextRenderer.DrawText(g, node.Flag.Data, Font, r, Color.White,
                    TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding);
            }
        }
    }

    /// <summary>A tree node; can be built and filled before it is added to a tree.</summary>
    public class Node : TreeNode
    {
        bool checkBoxVisible = true, flagVisible;

        public Node() { Flag = new NodeFlag(this); }

        public new NodeCollection Nodes => new NodeCollection(base.Nodes);

        /// <summary>Setting it moves the node (with its children) to the end of the new parent's nodes.</summary>
        public new Node Parent
        {
            get => base.Parent as Node;
            set { Remove(); value?.Nodes.Add(this); }
        }

        /// <summary>Sets the image shown whether or not the node is selected.</summary>
        public new int ImageIndex
        {
            get => base.ImageIndex;
            set { base.ImageIndex = value; SelectedImageIndex = value; }
        }

        public string Tooltip { get => ToolTipText; set => ToolTipText = value; }

        public bool CheckBoxVisible { get => checkBoxVisible; set { checkBoxVisible = value; Redraw(); } }

        public bool FlagVisible { get => flagVisible; set { flagVisible = value; Redraw(); } }

        public NodeFlag Flag { get; }

        /// <summary>The next node in display order (into expanded children), or null after the last.</summary>
        public new Node NextNode
        {
            get
            {
                if (IsExpanded && base.Nodes.Count > 0) return base.Nodes[0] as Node;
                for (TreeNode n = this; n != null; n = n.Parent)
                    if (n.NextNode != null) return n.NextNode as Node;
                return null;
            }
        }

        /// <summary>Makes this node its tree's SelectedNode.</summary>
        public void Select()
        {
            if (TreeView != null) TreeView.SelectedNode = this;
        }

        /// <summary>The number of direct child nodes.</summary>
        public int GetNodeCount() => base.Nodes.Count;

        internal void Redraw() => TreeView?.Invalidate();
    }

    public enum NodeFlagStyle { Circle, Rectangle }

    /// <summary>A node's flag: Data (a short text) drawn in a circle or square of Color.</summary>
    public class NodeFlag
    {
        readonly Node node;
        string data = "";
        NodeFlagStyle flagStyle;
        Color color = Color.Red;

        internal NodeFlag(Node node) { this.node = node; }

        public string Data { get => data; set { data = value; node.Redraw(); } }
        public NodeFlagStyle FlagStyle { get => flagStyle; set { flagStyle = value; node.Redraw(); } }
        public Color Color { get => color; set { color = value; node.Redraw(); } }
    }

    public class NodeCollection : IEnumerable<Node>
    {
        readonly TreeNodeCollection items;

        internal NodeCollection(TreeNodeCollection items) { this.items = items; }

        public int Count => items.Count;
        public Node this[int index] => (Node)items[index];
        public int Add(Node node) => items.Add(node);

        /// <summary>Enumerates a snapshot, so nodes may be moved while enumerating.</summary>
        public IEnumerator<Node> GetEnumerator()
        {
            var nodes = new TreeNode[items.Count];
            items.CopyTo(nodes, 0);
            foreach (var n in nodes) yield return (Node)n;
        }

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
