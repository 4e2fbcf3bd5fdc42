// Stand-in for Infragistics.Win.Appearance / AppearanceBase / FontData: a bag of look settings
// that the controls read when they paint their standard WinForms parts. Written from its callers.
using System;
using System.Drawing;

namespace Infragistics.Win
{
    public class FontData
    {
        DefaultableBoolean bold, italic, underline;
        string name;
        float size;
        internal event EventHandler Changed;
        void OnChanged() { if (Changed != null) Changed(this, EventArgs.Empty); }
        public DefaultableBoolean Bold { get { return bold; } set { bold = value; OnChanged(); } }
        public DefaultableBoolean Italic { get { return italic; } set { italic = value; OnChanged(); } }
        public DefaultableBoolean Underline { get { return underline; } set { underline = value; OnChanged(); } }
        /// <summary>
        /// Strikeout raises no Changed event, and Apply, IsDefault and MergeInto ignore it, so
        /// setting it has no effect on the font in this stub; the library's FontData carries
        /// strikeout into the font it produces.
        /// </summary>
        public DefaultableBoolean Strikeout { get; set; }
        public string Name { get { return name; } set { name = value; OnChanged(); } }
        public float SizeInPoints { get { return size; } set { size = value; OnChanged(); } }

        public string BoldAsString { get { return Bold.ToString(); } set { Bold = ParseBool(value); } }
        public string ItalicAsString { get { return Italic.ToString(); } set { Italic = ParseBool(value); } }
        public string UnderlineAsString { get { return Underline.ToString(); } set { Underline = ParseBool(value); } }

        static DefaultableBoolean ParseBool(string s)
        {
            DefaultableBoolean b;
            return Enum.TryParse(s, true, out b) ? b : DefaultableBoolean.Default;
        }

        /// <summary>The font these settings give when laid over the base font.</summary>
        public Font Apply(Font baseFont)
        {
            if (baseFont == null) return null;
            FontStyle st = baseFont.Style;
            if (Bold == DefaultableBoolean.True) st |= FontStyle.Bold; else if (Bold == DefaultableBoolean.False) st &= ~FontStyle.Bold;
            if (Italic == DefaultableBoolean.True) st |= FontStyle.Italic; else if (Italic == DefaultableBoolean.False) st &= ~FontStyle.Italic;
            if (Underline == DefaultableBoolean.True) st |= FontStyle.Underline; else if (Underline == DefaultableBoolean.False) st &= ~FontStyle.Underline;
            string name = string.IsNullOrEmpty(Name) ? baseFont.Name : Name;
            float size = SizeInPoints > 0 ? SizeInPoints : baseFont.SizeInPoints;
            if (st == baseFont.Style && name == baseFont.Name && size == baseFont.SizeInPoints) return baseFont;
            return new Font(name, size, st, GraphicsUnit.Point);
        }

        public bool IsDefault
        {
            get { return Bold == DefaultableBoolean.Default && Italic == DefaultableBoolean.Default && Underline == DefaultableBoolean.Default && string.IsNullOrEmpty(Name) && SizeInPoints <= 0; }
        }
    }

    public abstract class AppearanceBase
    {
        Color backColor = Color.Empty, backColor2 = Color.Empty;
        BackHatchStyle hatch;
        FontData fontData;
        Color _backColorDisabled;
        Color _foreColor;
        Color _foreColorDisabled;
        Color _borderColor;
        Color _borderColor3DBase;
        Alpha _borderAlpha;
        Alpha _themedElementAlpha;
        Alpha _imageAlpha;
        Alpha _backColorAlpha;
        int _alphaLevel;
        GradientStyle _backGradientStyle;
        GradientAlignment _backGradientAlignment;
        object _image;
        Image _imageBackground;
        ImageBackgroundStyle _imageBackgroundStyle;
        HAlign _imageHAlign;
        VAlign _imageVAlign;
        HAlign _textHAlign;
        VAlign _textVAlign;
        TextTrimming _textTrimming;
        System.Windows.Forms.Cursor _cursor;

        public event EventHandler PropertyChanged;
        protected void Changed() { if (PropertyChanged != null) PropertyChanged(this, EventArgs.Empty); }

        public Color BackColor { get { return backColor; } set { backColor = value; Changed(); } }
        public Color BackColor2 { get { return backColor2; } set { backColor2 = value; Changed(); } }
        public Color BackColorDisabled { get { return _backColorDisabled; } set { _backColorDisabled = value; Changed(); } }
        public Color ForeColor { get { return _foreColor; } set { _foreColor = value; Changed(); } }
        public Color ForeColorDisabled { get { return _foreColorDisabled; } set { _foreColorDisabled = value; Changed(); } }
        public Color BorderColor { get { return _borderColor; } set { _borderColor = value; Changed(); } }
        public Color BorderColor3DBase { get { return _borderColor3DBase; } set { _borderColor3DBase = value; Changed(); } }
        public Alpha BorderAlpha { get { return _borderAlpha; } set { _borderAlpha = value; Changed(); } }
        public Alpha ThemedElementAlpha { get { return _themedElementAlpha; } set { _themedElementAlpha = value; Changed(); } }
        public Alpha ImageAlpha { get { return _imageAlpha; } set { _imageAlpha = value; Changed(); } }
        public Alpha BackColorAlpha { get { return _backColorAlpha; } set { _backColorAlpha = value; Changed(); } }
        public int AlphaLevel { get { return _alphaLevel; } set { _alphaLevel = value; Changed(); } }
        public BackHatchStyle BackHatchStyle { get { return hatch; } set { hatch = value; Changed(); } }
        public GradientStyle BackGradientStyle { get { return _backGradientStyle; } set { _backGradientStyle = value; Changed(); } }
        public GradientAlignment BackGradientAlignment { get { return _backGradientAlignment; } set { _backGradientAlignment = value; Changed(); } }
        public object Image { get { return _image; } set { _image = value; Changed(); } }
        public Image ImageBackground { get { return _imageBackground; } set { _imageBackground = value; Changed(); } }
        public ImageBackgroundStyle ImageBackgroundStyle { get { return _imageBackgroundStyle; } set { _imageBackgroundStyle = value; Changed(); } }
        public HAlign ImageHAlign { get { return _imageHAlign; } set { _imageHAlign = value; Changed(); } }
        public VAlign ImageVAlign { get { return _imageVAlign; } set { _imageVAlign = value; Changed(); } }
        public HAlign TextHAlign { get { return _textHAlign; } set { _textHAlign = value; Changed(); } }
        public VAlign TextVAlign { get { return _textVAlign; } set { _textVAlign = value; Changed(); } }
        public TextTrimming TextTrimming { get { return _textTrimming; } set { _textTrimming = value; Changed(); } }
        public System.Windows.Forms.Cursor Cursor { get { return _cursor; } set { _cursor = value; Changed(); } }

        public string TextHAlignAsString { get { return TextHAlign.ToString(); } set { HAlign h; TextHAlign = Enum.TryParse(value, true, out h) ? h : HAlign.Default; } }
        public string TextVAlignAsString { get { return TextVAlign.ToString(); } set { VAlign v; TextVAlign = Enum.TryParse(value, true, out v) ? v : VAlign.Default; } }

        public FontData FontData { get { if (fontData == null) { fontData = new FontData(); fontData.Changed += (o, e) => Changed(); } return fontData; } }

        public void ResetBackColor() { BackColor = Color.Empty; }
        public void ResetBackColor2() { BackColor2 = Color.Empty; }
        public void ResetBackHatchStyle() { BackHatchStyle = BackHatchStyle.Default; }
        public void ResetForeColor() { ForeColor = Color.Empty; }
        public void ResetImage() { Image = null; }
        /// <summary>
        /// This stub leaves BorderColor3DBase, the four Alpha settings, AlphaLevel,
        /// BackGradientAlignment, ImageBackground and its style, ImageHAlign, ImageVAlign,
        /// TextTrimming and Cursor unchanged, unlike the library's Reset, which returns every
        /// appearance property to its default. The first line writes fields directly and drops
        /// fontData, so those steps raise no event of their own, and the closing Changed call
        /// signals them.
        /// </summary>
        public void Reset()
        {
            backColor = backColor2 = Color.Empty; hatch = BackHatchStyle.Default; fontData = null;
            ForeColor = ForeColorDisabled = BorderColor = BackColorDisabled = Color.Empty;
            Image = null; TextHAlign = HAlign.Default; TextVAlign = VAlign.Default;
            BackGradientStyle = GradientStyle.Default; Changed();
        }

        /// <summary>Copies every set value of this appearance onto another.</summary>
        public void MergeInto(AppearanceBase target)
        {
            if (target == null) return;
            if (!BackColor.IsEmpty) target.BackColor = BackColor;
            if (!BackColor2.IsEmpty) target.BackColor2 = BackColor2;
            if (!ForeColor.IsEmpty) target.ForeColor = ForeColor;
            if (!BorderColor.IsEmpty) target.BorderColor = BorderColor;
            if (Image != null) target.Image = Image;
            if (TextHAlign != HAlign.Default) target.TextHAlign = TextHAlign;
            if (TextVAlign != VAlign.Default) target.TextVAlign = TextVAlign;
            if (fontData != null)
            {
                if (fontData.Bold != DefaultableBoolean.Default) target.FontData.Bold = fontData.Bold;
                if (fontData.Italic != DefaultableBoolean.Default) target.FontData.Italic = fontData.Italic;
                if (fontData.Underline != DefaultableBoolean.Default) target.FontData.Underline = fontData.Underline;
                if (!string.IsNullOrEmpty(fontData.Name)) target.FontData.Name = fontData.Name;
                if (fontData.SizeInPoints > 0) target.FontData.SizeInPoints = fontData.SizeInPoints;
            }
        }

        /// <summary>The image as a Bitmap, when it is one (the image may also be an index into an image list).</summary>
        public Image GetImage(System.Windows.Forms.ImageList list)
        {
            if (Image is Image) return (Image)Image;
            if (list != null && Image is int && (int)Image >= 0 && (int)Image < list.Images.Count) return list.Images[(int)Image];
            if (list != null && Image is string && list.Images.ContainsKey((string)Image)) return list.Images[(string)Image];
            return null;
        }

        public System.Drawing.ContentAlignment TextContentAlignment
        {
            get
            {
                int col = TextHAlign == HAlign.Center ? 1 : TextHAlign == HAlign.Right ? 2 : 0;
                int row = TextVAlign == VAlign.Top ? 0 : TextVAlign == VAlign.Bottom ? 2 : 1;
                return (System.Drawing.ContentAlignment)(1 << (row * 4 + col));
            }
        }

        /// <summary>Lays the set colours and font onto a WinForms control.</summary>
        public void ApplyTo(System.Windows.Forms.Control c)
        {
            if (c == null) return;
            if (!BackColor.IsEmpty) c.BackColor = BackColor;
            if (!ForeColor.IsEmpty) c.ForeColor = ForeColor;
            if (fontData != null && !fontData.IsDefault) c.Font = fontData.Apply(c.Font);
        }
    }

    public class Appearance : AppearanceBase
    {
        public Appearance() { }
        public Appearance(string key) { Key = key; }
        public string Key { get; set; }
        public object Tag { get; set; }
    }
}
