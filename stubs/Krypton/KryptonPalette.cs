// Stand-in for the Krypton toolkit (ComponentFactory.Krypton.Toolkit): the manager, its global palette
// (answered with the system's own Windows Forms fonts and colours), palette states and enums SolneRel uses.
using System;
using System.ComponentModel;
using System.Drawing;

namespace ComponentFactory.Krypton.Toolkit
{
    public enum PaletteMode { Global, Office2010Blue, Office2010Silver, Office2010Black }
    public enum PaletteModeManager { Office2010Silver }
    public enum LabelStyle { NormalControl, ShortText, SuperTip }
    public enum GridStyle { Sheet }
    public enum DataGridViewStyle { Mixed, Sheet }
    public enum PaletteRelativeAlign { Inherit, Near, Center, Far }
    public enum VisualOrientation { Left, Right }
    public enum InheritBool { Inherit, True, False }
    public enum PaletteState { Normal }
    public enum PaletteBackStyle { GridBackgroundSheet }

    public class KryptonManager : Component
    {
        private static readonly IPalette SystemPalette = new SystemColorsPalette();
        public KryptonManager() { }
        public KryptonManager(IContainer container) { container.Add(this); }
        public PaletteModeManager GlobalPaletteMode { get; set; }
        /// <summary>
        /// This is the same system-colour palette whatever GlobalPaletteMode holds; in Krypton the
        /// global palette follows the mode, so Office 2010 colours never appear here.
        /// </summary>
        public IPalette GlobalPalette { get { return SystemPalette; } }
    }

    public interface IPalette
    {
        KryptonColorTable ColorTable { get; }
        Color GetBackColor1(PaletteBackStyle style, PaletteState state);
    }

    public class KryptonColorTable
    {
        // The controls' default font: Mono's menu font is far larger than the layouts were drawn for.
        public Font MenuStripFont { get { return SystemFonts.DefaultFont; } }
        public Color MenuItemText { get { return SystemColors.MenuText; } }
        public Color MenuStripText { get { return SystemColors.MenuText; } }
    }

    internal sealed class SystemColorsPalette : IPalette
    {
        private readonly KryptonColorTable _colorTable = new KryptonColorTable();
        public KryptonColorTable ColorTable { get { return _colorTable; } }
        // A grid's sheet is a data area (window colour); panels and controls take the control colour.
        public Color GetBackColor1(PaletteBackStyle style, PaletteState state)
        {
            return style == PaletteBackStyle.GridBackgroundSheet ? SystemColors.Window : SystemColors.Control;
        }
    }

    public class PaletteTriple
    {
        internal PaletteTriple(Action<Color> backChanged, Action contentChanged)
        {
            Back = new PaletteBack(backChanged);
            Content = new PaletteContent(contentChanged);
        }
        public PaletteBack Back { get; private set; }
        public PaletteContent Content { get; private set; }
    }

    public class PaletteBack
    {
        private readonly Action<Color> _changed;
        private Color _color1 = Color.Empty;
        internal PaletteBack(Action<Color> changed) { _changed = changed; }
        public Color Color1
        {
            get { return _color1; }
            set { _color1 = value; if (_changed != null) _changed(value); }
        }
    }

    public class PaletteContent
    {
        internal PaletteContent(Action changed)
        {
            ShortText = new PaletteContentText(changed);
            Image = new PaletteContentImage(changed);
        }
        public PaletteContentText ShortText { get; private set; }
        public PaletteContentImage Image { get; private set; }
    }

    public class PaletteContentText
    {
        private readonly Action _changed;
        private Font _font;
        private PaletteRelativeAlign _textH, _textV;
        internal PaletteContentText(Action changed) { _changed = changed; }
        public Font Font { get { return _font; } set { _font = value; Changed(); } }
        /// <summary>
        /// MultiLine and MultiLineH are only stored and raise no change, so no control here wraps
        /// its text by them as Krypton does.
        /// </summary>
        public InheritBool MultiLine { get; set; }
        public PaletteRelativeAlign MultiLineH { get; set; }
        public PaletteRelativeAlign TextH { get { return _textH; } set { _textH = value; Changed(); } }
        public PaletteRelativeAlign TextV { get { return _textV; } set { _textV = value; Changed(); } }
        private void Changed() { if (_changed != null) _changed(); }

        // Text starts at the left and sits in the middle unless aligned otherwise.
        internal static ContentAlignment Alignment(PaletteRelativeAlign h, PaletteRelativeAlign v)
        {
            int column = h == PaletteRelativeAlign.Far ? 2 : h == PaletteRelativeAlign.Center ? 1 : 0;
            int row = v == PaletteRelativeAlign.Near ? 0 : v == PaletteRelativeAlign.Far ? 2 : 1;
            return (ContentAlignment)(1 << (row * 4 + column));
        }
    }

    public class PaletteContentImage
    {
        private readonly Action _changed;
        private PaletteRelativeAlign _imageH;
        internal PaletteContentImage(Action changed) { _changed = changed; }
        public PaletteRelativeAlign ImageH { get { return _imageH; } set { _imageH = value; if (_changed != null) _changed(); } }
    }
}
