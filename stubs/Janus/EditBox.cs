// Stand-in for the commercial edit box (namespace Janus.Windows.GridEX.EditControls) used by the
// WordConnect forms: a text box with an optional image button on its right.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Janus.Windows.GridEX.EditControls
{
    public enum EditButtonStyle { NoButton, Image }

    /// <summary>
    /// A text box with a button shown when ButtonStyle is Image. The inner text box's key, click and
    /// text events are raised as this control's own events (with the same event args, so e.Handled works).
    /// </summary>
    public class EditBox : UserControl
    {
        readonly TextBox box = new TextBox { Dock = DockStyle.Fill };
        readonly Button button = new Button { Dock = DockStyle.Right, Width = 24, Visible = false, TabStop = false };
        EditButtonStyle buttonStyle;
        TextAlignment textAlignment;
        Size buttonImageSize = new Size(16, 16);

        public EditBox()
        {
            Controls.Add(box);
            Controls.Add(button);
            Size = new Size(100, 20);
            box.TextChanged += (s, e) => OnTextChanged(e);
            box.KeyDown += (s, e) => OnKeyDown(e);
            box.KeyPress += (s, e) => OnKeyPress(e);
            box.KeyUp += (s, e) => OnKeyUp(e);
            box.Click += (s, e) => OnClick(e);
            button.Click += (s, e) => OnButtonClick(e);
        }

        /// <summary>Raised when the button is clicked.</summary>
        public event EventHandler ButtonClick;

        protected virtual void OnButtonClick(EventArgs e) => ButtonClick?.Invoke(this, e);

        public override string Text { get => box.Text; set => box.Text = value; }

        public bool ReadOnly { get => box.ReadOnly; set => box.ReadOnly = value; }

        public TextAlignment TextAlignment
        {
            get => textAlignment;
            set
            {
                textAlignment = value;
                box.TextAlign = value == TextAlignment.Far ? HorizontalAlignment.Right
                    : value == TextAlignment.Center ? HorizontalAlignment.Center : HorizontalAlignment.Left;
            }
        }

        public EditButtonStyle ButtonStyle
        {
            get => buttonStyle;
            set { buttonStyle = value; button.Visible = value == EditButtonStyle.Image; }
        }

        public Image ButtonImage { get => button.Image; set => button.Image = value; }

        public Font ButtonFont { get => button.Font; set => button.Font = value; }

        /// <summary>The button is this wide plus 8 pixels.</summary>
        public Size ButtonImageSize
        {
            get => buttonImageSize;
            set { buttonImageSize = value; button.Width = value.Width + 8; }
        }
    }
}
