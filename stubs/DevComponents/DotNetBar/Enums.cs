// Stand-in for DevComponents DotNetBar: the enumerations its callers name.
namespace DevComponents.DotNetBar
{
    public enum eBackgroundImagePosition { BottomLeft = 1 }
    public enum eBarType { StatusBar = 1 }
    public enum eBorderSide { Left = 1, Bottom = 2 }
    public enum eBorderType { SingleLine = 1, DoubleLine, RoundRectangleShadow }
    public enum eButtonColor { BlueWithBackground = 1, Flat, Office2007WithBackground }
    public enum eButtonStyle { ImageAndText = 1 }
    public enum eButtonTextAlignment { Center, Left, Right }
    public enum eCheckBoxStyle { RadioButton = 1 }
    public enum eColorSchemePart { BarBackground = 1, BarBackground2, ItemBorder, ItemSeparator, ItemText, PanelBackground, PanelBackground2, PanelBorder, PanelText }
    public enum eCornerType { Square = 1 }
    public enum eDotNetBarStyle { Office2007 = 1, Office2010, OfficeMobile2014, StyleManagerControlled }
    public enum eImagePosition { Left, Right, Top, Bottom }
    public enum eItemAlignment { Far = 1 }
    public enum eOrientation { Vertical = 1 }
    public enum eShortcut { Del = 1, F2, F4 }
    public enum eStyle { Office2013 = 1, Windows7Blue }
    public enum eStyleBorderType { Solid = 1 }
    public enum eSuperTabLayoutType { MultiLine = 1 }
    public enum eSuperTabStyle { Office2010BackstageBlue = 1 }
    public enum eTabStripAlignment { Left = 1 }
    public enum eWatermarkBehavior { HideNonEmpty = 1 }
    public enum eTaskDialogIcon { None }
    // Values of the Windows task dialog's common button flags.
    [System.Flags] public enum eTaskDialogButton { Ok = 1, Yes = 2, No = 4, Cancel = 8, Retry = 16, Close = 32 }
    public enum eTaskDialogResult { None = 0, Ok = 1, Yes = 2, No = 4, Cancel = 8, Retry = 16, Close = 32 }
}

namespace DevComponents.DotNetBar.Validator
{
    // Same order as the callers' own highlight colour list.
    public enum eHighlightColor { None, Red, Blue, Green, Orange }
}

namespace DevComponents.Editors
{
    public enum eDateTimePickerFormat { ShortDate, LongDate, Time, TimeComputer, Custom }
    public enum eHorizontalAlignment { Left }
}

namespace DevComponents.Editors.DateTimeAdv
{
    public enum eDateTimeSelectorVisibility { Both = 1 }
    public enum eTimeSelectorFormat { Time24H = 1 }
}
