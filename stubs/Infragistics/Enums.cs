// Replacement written for QuareTix PV: enumerations of the Infragistics.Win namespaces that the
// project's forms set. Own code; members that the designers cast from numbers have their own
// numbered entries so that every cast names a defined value.
namespace Infragistics.Win
{
    public enum Alpha { Default, Opaque, Transparent, UseAlphaLevel }
    public enum ButtonAlignment { Default, Left, Right }
    public enum ButtonDisplayStyle { Always, Never, OnMouseEnter, OnMouseHover, OnFocus }
    public enum ConversionDirection { EditorToOwner, OwnerToEditor, EditorToDisplay, DisplayToEditor }
    public enum DefaultableBoolean { Default, True, False }
    public enum DropDownListAlignment { Default, Left, Right, Center }
    public enum EmbeddableElementDisplayStyle { Default, Standard, Office2007, WindowsVista, System, Office2010, Office2013 }
    public enum GradientAlignment { Default, Element, Client, Form, Container }
    public enum GradientStyle { Default, None, Vertical, Horizontal, Elliptical, Circular, Rectangular, BackwardDiagonal, ForwardDiagonal }
    public enum HAlign { Default, Left, Center, Right }
    public enum VAlign { Default, Top, Middle, Bottom }
    public enum HeaderStyle { Default, Standard, XPThemed, WindowsXPCommand, WindowsVista, Office2007 }
    public enum ImageBackgroundStyle { Default, Centered, Stretched, Tiled }
    public enum ScaleImage { Never, OnlyWhenNeeded, Always }
    public enum SpinButtonDisplayStyle { None, OnLeft, OnRight }
    public enum TextRenderingMode { Default, GDIPlus, GDI, ClearType, ClearTypeGridFit }
    public enum TextTrimming { Default, None, Character, EllipsisCharacter, EllipsisPath, EllipsisWord, Word }
    public enum UIElementBorderStyle { Default, None, Solid, Dotted, Dashed, Etched, Inset, Raised, InsetSoft, RaisedSoft, FixedSingle, Rounded1, Rounded1Etched, Rounded3, Rounded4, Rounded4Thick, TwoColor, WindowsVista }
    public enum UIElementButtonStyle { Default, Button, Button3D, ButtonSoft, Flat, FlatBorderless, Borderless, OfficeXPToolbarButton, PopupBorderless, PopupSoft, ScenicRibbonButton, WindowsXPCommandButton, WindowsVistaButton, VisualStudio2005Button, Office2003ToolbarButton, Office2007RibbonButton, Office2010Button, ButtonSoftExtended, ControlPanel, Office2013Button, ScenicButton }
    public enum ValueListDisplayStyle { Default, DisplayText, DataValue, Picture, DisplayTextAndPicture }
}

namespace Infragistics.Win.Layout
{
    public enum GridBagLayoutAllowMoving { None, AllowAll, AllowWithinSameRow }
    public enum GridBagLayoutAllowSpanSizing { Default, None, AllowAll }
}

namespace Infragistics.Win.UltraWinScrollBar
{
    public enum ScrollBarDisplayStyle { Default, Never, Always, Automatic }
}

// Namespaces the files import without naming a type from them.
namespace Infragistics.Win.UltraWinStatusBar { internal static class NamespaceAnchor { } }
namespace Infragistics.Win.UltraWinToolTip { internal static class NamespaceAnchor { } }
namespace Infragistics.Win.CalcEngine { internal static class NamespaceAnchor { } }
namespace Infragistics.UltraChart.Core.Primitives { internal static class NamespaceAnchor { } }
namespace Infragistics.UltraChart.Core.Layers { internal static class NamespaceAnchor { } }
namespace Infragistics.UltraChart.Data { internal static class NamespaceAnchor { } }
namespace Infragistics.UltraChart.Shared.Events { internal static class NamespaceAnchor { } }
