// Stand-in for the Krypton toolkit (ComponentFactory.Krypton.Toolkit): its controls, built on the
// Windows Forms controls they stand for, with only the members SolneRel calls.
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public class KryptonForm : Form
    {
        /// <summary>
        /// PaletteMode is only stored: the form keeps the plain Windows Forms look, while Krypton
        /// draws it with the chosen palette.
        /// </summary>
        public PaletteMode PaletteMode { get; set; }
    }

    public class KryptonPanel : Panel, ISupportInitialize
    {
        public PaletteMode PaletteMode { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>Text of a control, kept in the control's own Text.</summary>
    public class ContentValues
    {
        private readonly Control _owner;
        internal ContentValues(Control owner) { _owner = owner; }
        public string Text { get { return _owner.Text; } set { _owner.Text = value; } }
    }

    public class ButtonValues : ContentValues
    {
        private readonly Button _owner;
        internal ButtonValues(Button owner) : base(owner) { _owner = owner; }
        public Image Image { get { return _owner.Image; } set { _owner.Image = value; } }
    }

    public class KryptonButton : Button
    {
        public KryptonButton()
        {
            Values = new ButtonValues(this);
            TextImageRelation = TextImageRelation.ImageBeforeText;
        }
        public ButtonValues Values { get; private set; }
    }

    public class KryptonLabel : Label
    {
        public KryptonLabel()
        {
            AutoSize = true;
            Values = new ContentValues(this);
            StateCommon = new PaletteContent(ApplyState);
            StateNormal = new PaletteContent(ApplyState);
        }
        public ContentValues Values { get; private set; }
        public PaletteContent StateCommon { get; private set; }
        public PaletteContent StateNormal { get; private set; }

        // StateNormal overrides StateCommon; an unset font or alignment leaves the label as it is.
        private void ApplyState()
        {
            PaletteContentText n = StateNormal.ShortText, c = StateCommon.ShortText;
            Font font = n.Font ?? c.Font;
            if (font != null) Font = font;
            TextAlign = PaletteContentText.Alignment(n.TextH != PaletteRelativeAlign.Inherit ? n.TextH : c.TextH,
                                                     n.TextV != PaletteRelativeAlign.Inherit ? n.TextV : c.TextV);
        }
    }

    public class KryptonWrapLabel : Label
    {
        public KryptonWrapLabel() { AutoSize = true; }
        /// <summary>
        /// LabelStyle is only stored and changes neither font nor colour here, unlike Krypton,
        /// where it picks the label's palette style.
        /// </summary>
        public LabelStyle LabelStyle { get; set; }

        // Sizing itself, the label wraps its text at MaximumSize.Width and grows in height.
        public override Size GetPreferredSize(Size proposedSize)
        {
            if (MaximumSize.Width <= 0) return base.GetPreferredSize(proposedSize);
            Size text = TextRenderer.MeasureText(Text, Font, new Size(MaximumSize.Width - Padding.Horizontal, int.MaxValue), TextFormatFlags.WordBreak);
            return new Size(text.Width + Padding.Horizontal, text.Height + Padding.Vertical);
        }
    }

    public class KryptonCheckBox : CheckBox
    {
        private VisualOrientation _checkPosition;
        public KryptonCheckBox()
        {
            AutoSize = true;
            Values = new ContentValues(this);
        }
        public ContentValues Values { get; private set; }
        /// <summary>
        /// As on KryptonWrapLabel, LabelStyle has no effect here.
        /// </summary>
        public LabelStyle LabelStyle { get; set; }
        public VisualOrientation CheckPosition
        {
            get { return _checkPosition; }
            set
            {
                _checkPosition = value;
                CheckAlign = value == VisualOrientation.Right ? ContentAlignment.MiddleRight : ContentAlignment.MiddleLeft;
            }
        }
    }

    public class KryptonRadioButton : RadioButton
    {
        public KryptonRadioButton()
        {
            AutoSize = true;
            Values = new ContentValues(this);
        }
        public ContentValues Values { get; private set; }
    }

    public class KryptonTextBox : TextBox
    {
        /// <summary>
        /// Only StateActive.Back.Color1 does anything: it sets BackColor for good, not just while
        /// the box is active as in Krypton, and content settings are ignored.
        /// </summary>
        public KryptonTextBox() { StateActive = new PaletteTriple(c => BackColor = c, null); }
        public PaletteTriple StateActive { get; private set; }
    }

    public class KryptonRichTextBox : RichTextBox
    {
        public KryptonRichTextBox() { StateActive = new PaletteTriple(c => BackColor = c, null); }
        public PaletteTriple StateActive { get; private set; }
    }

    public class KryptonMaskedTextBox : MaskedTextBox { }

    public class KryptonComboBox : ComboBox, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class KryptonListItem : Component
    {
        public object Tag { get; set; }
    }

    public class KryptonListBox : ListBox { }

    public class KryptonCheckedListBox : CheckedListBox { }

    public class KryptonNumericUpDown : NumericUpDown { }

    public class DataGridViewStyles
    {
        /// <summary>
        /// These grid styles are only stored; the grid keeps the standard DataGridView look instead
        /// of the Krypton sheet styling.
        /// </summary>
        public DataGridViewStyle Style { get; set; }
        public PaletteBackStyle StyleBackground { get; set; }
        public GridStyle StyleColumn { get; set; }
        public GridStyle StyleDataCells { get; set; }
        public GridStyle StyleRow { get; set; }
    }

    public class KryptonDataGridView : DataGridView
    {
        public KryptonDataGridView() { GridStyles = new DataGridViewStyles(); }
        public DataGridViewStyles GridStyles { get; private set; }
        public bool HideOuterBorders
        {
            get { return BorderStyle == BorderStyle.None; }
            set { BorderStyle = value ? BorderStyle.None : BorderStyle.FixedSingle; }
        }
    }

    /// <summary>Heading (the header's Text), description and image drawn on a KryptonHeader.</summary>
    public class HeaderValues
    {
        private readonly Control _owner;
        private string _description = "";
        private Image _image;
        private Color _imageTransparentColor = Color.Empty;
        internal HeaderValues(Control owner) { _owner = owner; }
        public string Heading { get { return _owner.Text; } set { _owner.Text = value; } }
        public string Description { get { return _description; } set { _description = value ?? ""; _owner.Invalidate(); } }
        public Image Image { get { return _image; } set { _image = value; _owner.Invalidate(); } }
        public Color ImageTransparentColor { get { return _imageTransparentColor; } set { _imageTransparentColor = value; _owner.Invalidate(); } }
    }

    public class KryptonHeader : Control
    {
        public KryptonHeader()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            Values = new HeaderValues(this);
            // Back colours set on StateNormal are ignored and the header always paints the system
            // caption gradient, where Krypton would use them.
            StateNormal = new PaletteTriple(null, Invalidate);
            Size = new Size(200, 31);
        }
        public HeaderValues Values { get; private set; }
        public PaletteTriple StateNormal { get; private set; }

        protected override void OnTextChanged(System.EventArgs e)
        {
            base.OnTextChanged(e);
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            Rectangle r = ClientRectangle;
            if (r.Width <= 0 || r.Height <= 0) return;
            using (var back = new System.Drawing.Drawing2D.LinearGradientBrush(r, SystemColors.GradientActiveCaption, SystemColors.ActiveCaption, 90f))
                g.FillRectangle(back, r);
            int left = 6, right = r.Width - 6;
            Image image = Values.Image;
            if (image != null)
            {
                bool far = StateNormal.Content.Image.ImageH == PaletteRelativeAlign.Far;
                var dest = new Rectangle(far ? right - image.Width : left, (r.Height - image.Height) / 2, image.Width, image.Height);
                using (var attributes = new ImageAttributes())
                {
                    if (!Values.ImageTransparentColor.IsEmpty)
                        attributes.SetColorKey(Values.ImageTransparentColor, Values.ImageTransparentColor);
                    g.DrawImage(image, dest, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes);
                }
                if (far) right = dest.Left - 6; else left = dest.Right + 6;
            }
            var flags = TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix;
            using (var bold = new Font(Font.FontFamily, Font.Size + 2, FontStyle.Bold))
            {
                var textArea = new Rectangle(left, 0, System.Math.Max(0, right - left), r.Height);
                TextRenderer.DrawText(g, Text, bold, textArea, SystemColors.ActiveCaptionText, flags);
                int headingWidth = string.IsNullOrEmpty(Text) ? 0 : TextRenderer.MeasureText(g, Text, bold, textArea.Size, flags).Width + 6;
                textArea = new Rectangle(left + headingWidth, 0, System.Math.Max(0, right - left - headingWidth), r.Height);
                TextRenderer.DrawText(g, Values.Description, Font, textArea, SystemColors.ActiveCaptionText, flags);
            }
        }
    }
}
