// Stand-in for the commercial tree view's style and option types (namespace PureComponents.TreeView):
// the designer of formGroupCompanySelector sets them; they are kept and do not change the look.
using System.Drawing;

namespace PureComponents.TreeView
{
    public enum BorderStyle { None, Solid }
    public enum FillStyle { Solid, VerticalFading }
    public enum LineStyle { None, Solid }
    public enum CheckBoxBorderStyle { None, Solid }
    public enum ExpandBoxShape { Rectangle, Ellipse }
    public enum UnderlineStyle { None, Hover }
    public enum SelectionMode { Normal }

    public class ContextMenuStrings
    {
        public string AddNode { get; set; }
        public string Collapse { get; set; }
        public string Copy { get; set; }
        public string DeleteNode { get; set; }
        public string EditNode { get; set; }
        public string Expand { get; set; }
        public string LoadXml { get; set; }
        public string MoveBottom { get; set; }
        public string MoveDown { get; set; }
        public string MoveLeft { get; set; }
        public string MoveRight { get; set; }
        public string MoveTop { get; set; }
        public string MoveUp { get; set; }
        public string Paste { get; set; }
        public string SaveXml { get; set; }
    }

    public class TreeViewStyle
    {
        public bool AutoCollapse { get; set; }
        public Color BackColor { get; set; }
        public Color BorderColor { get; set; }
        public BorderStyle BorderStyle { get; set; }
        public Color FadeColor { get; set; }
        public FillStyle FillStyle { get; set; }
        public Color FlashColor { get; set; }
        public bool FullRowSelect { get; set; }
        public bool HighlightSelectedPath { get; set; }
        public Color LineColor { get; set; }
        public LineStyle LineStyle { get; set; }
        public int NodeSpaceHorizontal { get; set; }
        public int NodeSpaceVertical { get; set; }
        public NodeStyle NodeStyle { get; set; }
        public bool ShowLines { get; set; }
        public bool ShowPlusMinus { get; set; }
        public bool ShowSubitemsIndicator { get; set; }
        public bool TrackNodeHover { get; set; }
    }

    public class NodeStyle
    {
        public CheckBoxStyle CheckBoxStyle { get; set; }
        public ExpandBoxStyle ExpandBoxStyle { get; set; }
        public Font Font { get; set; }
        public Color ForeColor { get; set; }
        public Color HoverBackColor { get; set; }
        public Color HoverForeColor { get; set; }
        public NodeStyle Parent { get; set; }
        public Color SelectedBackColor { get; set; }
        public Color SelectedBorderColor { get; set; }
        public FillStyle SelectedFillStyle { get; set; }
        public Color SelectedForeColor { get; set; }
        public NodeTooltipStyle TooltipStyle { get; set; }
        public Color UnderlineColor { get; set; }
        public UnderlineStyle UnderlineStyle { get; set; }
    }

    public class CheckBoxStyle
    {
        public Color BackColor { get; set; }
        public Color BorderColor { get; set; }
        public CheckBoxBorderStyle BorderStyle { get; set; }
        public Color CheckColor { get; set; }
        public Color HoverBackColor { get; set; }
        public Color HoverBorderColor { get; set; }
        public Color HoverCheckColor { get; set; }
    }

    public class ExpandBoxStyle
    {
        public Color BackColor { get; set; }
        public Color BorderColor { get; set; }
        public Color ForeColor { get; set; }
        public ExpandBoxShape Shape { get; set; }
    }

    public class NodeTooltipStyle
    {
        public Color BackColor { get; set; }
        public Color BorderColor { get; set; }
        public Font Font { get; set; }
        public Color ForeColor { get; set; }
    }
}
