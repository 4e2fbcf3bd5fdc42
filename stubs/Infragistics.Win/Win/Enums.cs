// Stand-in for the Infragistics.Win common enumerations, written from their callers.
namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default, True, False }
    public enum UIElementBorderStyle { Default, None, Solid, Dotted, Dashed, Etched, Inset, InsetSoft, Raised, RaisedSoft, Rounded1, Rounded4 }
    public enum AutoCompleteMode { Default, None, Append, Suggest, SuggestAppend }
    public enum GradientStyle { Default, None, Horizontal, Vertical, BackwardDiagonal, ForwardDiagonal, Elliptical, Rectangular, Circular }
    public enum GradientAlignment { Default, Element, Client, Form, Container }
    public enum ValueListSortStyle { None, Ascending, Descending, AscendingByValue, DescendingByValue }
    public enum UIElementButtonStyle { Default, Button, Button3D, ButtonSoft, Flat, Office, Office2003ToolbarButton, Popup, PopupBorderless, PopupSoft, PopupSoftBorderless, WindowsVistaButton, WindowsVistaToolbarButton, Borderless }
    public enum HAlign { Default, Left, Center, Right }
    public enum VAlign { Default, Top, Middle, Bottom }
    public enum ButtonDisplayStyle { Always, Never, OnMouseEnter, OnMouseHover, OnFocus }
    public enum HeaderStyle { Default, Standard, WindowsXPCommand, XPThemed, WindowsVista }
    public enum TextTrimming { Default, None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }
    public enum EmbeddableElementDisplayStyle { Default, Standard, Office2000, OfficeXP, Office2003, Office2007, Office, WindowsVista }
    public enum ToolTipDisplayStyle { Default, Standard, BalloonTip, Office2007, Office }
    public enum DropDownStyle { Default, DropDown, DropDownList }
    public enum Alpha { Default, Opaque, Transparent, UseAlphaLevel }
    public enum BackHatchStyle { Default, None, LargeCheckerBoard, SmallCheckerBoard, Cross, DiagonalCross }
    public enum ImageBackgroundStyle { Default, Centered, Stretched, Tiled }
    public enum EmbeddableElementType { Default }
}
