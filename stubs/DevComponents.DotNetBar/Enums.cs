// Stand-in for the commercial control suite's types used by this project: the enumerations, with only the values the project uses.
namespace DevComponents.DotNetBar
{
    public enum eDotNetBarStyle { Office2003, Office2007, StyleManagerControlled }
    public enum eButtonColor { Orange, OrangeWithBackground }
    public enum eButtonStyle { ImageAndText }
    // CheckBox is the default style of a CheckBoxX.
    public enum eCheckBoxStyle { CheckBox, RadioButton }
    public enum eCornerType { Square }
    public enum eShortcut { AltDown }
    public enum eColorSchemePart { BarBackground, BarBackground2, BarDockedBorder, PanelBackground, PanelBackground2 }
    public enum eStyleBorderType { Solid }
    public enum eBarType { StatusBar }
    public enum eGrabHandleStyle { ResizeHandle }
    public enum ePropertyGridHelpType { FullDescription }
}

namespace DevComponents.Editors
{
    public enum eHorizontalAlignment { Right }
    // Same number as System.Windows.Forms.DateTimePickerFormat.Short.
    public enum eDateTimePickerFormat { Short = 2 }
}
