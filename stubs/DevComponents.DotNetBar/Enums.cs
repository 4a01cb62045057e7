// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// Cosmetic enums: only the values the project names (plus a default where one is needed).
using System;

namespace DevComponents.DotNetBar
{
    public enum eOrientation { Horizontal, Vertical }
    public enum eHorizontalItemsAlignment { Left, Center, Right }
    public enum eVerticalItemsAlignment { Top, Middle, Bottom }
    public enum eBorderType { None, SingleLine, Etched }
    [Flags] public enum eBorderSide { None = 0, Left = 1, Right = 2, Top = 4, Bottom = 8, All = 15 }
    public enum eButtonColor { Office2007WithBackground, Orange, OrangeWithBackground, BlueWithBackground, BlueOrb }
    public enum eColorSchemePart { None, BarBackground, BarBackground2, BarDockedBorder, BarDockedText, PanelBackground, PanelBackground2, PanelBorder, PanelText }
    public enum eDotNetBarStyle { OfficeXP, Office2003, VS2005, Office2007, StyleManagerControlled }
    public enum eTabItemColor { Default, Green, Purple, Red, Teal }
    public enum eTabLayoutType { FitContainer }
}
