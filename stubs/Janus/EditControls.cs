// Stand-in for the commercial edit controls (namespaces Janus.Windows.EditControls and Janus.Windows.UI)
// used by the WordConnect forms; plain Windows Forms controls with the extra members those forms set.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Janus.Windows.UI;

namespace Janus.Windows.UI
{
    public enum VisualStyle { Standard, OfficeXP }
}

namespace Janus.Windows.EditControls
{
    /// <summary>A button that shows its Icon (as a 16x16 image) or Image before the text.</summary>
    public class UIButton : Button
    {
        Icon icon;
        VisualStyle visualStyle;

        public UIButton() { TextImageRelation = TextImageRelation.ImageBeforeText; }

        public Icon Icon
        {
            get => icon;
            set { icon = value; Image = value == null ? null : new Icon(value, 16, 16).ToBitmap(); }
        }

        public bool UseThemes { get; set; } = true;

        /// <summary>OfficeXP draws the button flat.</summary>
        public VisualStyle VisualStyle
        {
            get => visualStyle;
            set { visualStyle = value; FlatStyle = value == VisualStyle.OfficeXP ? FlatStyle.Flat : FlatStyle.Standard; }
        }
    }

    /// <summary>A group box whose caption shows an optional icon before the text.</summary>
    public class UIGroupBox : GroupBox, ISupportInitialize
    {
        Icon icon;

        public Icon Icon { get => icon; set { icon = value; Invalidate(); } }

        public void BeginInit() { }
        public void EndInit() { }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (icon == null) { base.OnPaint(e); return; }
            var g = e.Graphics;
            int h = System.Math.Max(Font.Height, 16), y = h / 2;
            int textWidth = TextRenderer.MeasureText(g, Text, Font).Width;
            g.DrawLines(SystemPens.ControlDark, new[] {
                new Point(6, y), new Point(0, y), new Point(0, Height - 1),
                new Point(Width - 1, Height - 1), new Point(Width - 1, y), new Point(System.Math.Min(28 + textWidth, Width - 1), y) });
            g.DrawIcon(icon, new Rectangle(8, (h - 16) / 2, 16, 16));
            TextRenderer.DrawText(g, Text, Font, new Point(26, (h - Font.Height) / 2), ForeColor);
        }
    }

    public class UIRadioButton : RadioButton { }

    public class UICheckBox : CheckBox { }

    /// <summary>Value runs from 0 to 100.</summary>
    public class UIProgressBar : ProgressBar { }
}
