// Stand-in for the shared Infragistics.Win enumerations (values as the callers use them).
using System;

namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default = 0, True = 1, False = 2 }

    public enum GradientStyle { Default, None, Vertical, Horizontal, BackwardDiagonal, ForwardDiagonal, Elliptical, Rectangular, Circular, VerticalBump, HorizontalBump }

    public enum GradientAlignment { Default, Element, Client, Form, Container }

    public enum HAlign { Default, Left, Center, Right }

    public enum VAlign { Default, Top, Middle, Bottom }

    public enum HeaderStyle { Default, Standard, XPThemed, WindowsXPCommand, WindowsVista }

    public enum TextTrimming { Default, None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }

    public enum UIElementBorderStyle { Default, None, Solid, Dashed, Dotted, Etched, Inset, InsetSoft, Raised, RaisedSoft, Rounded1, Rounded1Etched, Rounded3, Rounded4, Rounded4Thick, TwoColor, WindowsVista }

    [Flags]
    public enum DrawPhase { None = 0, BeforeDrawElement = 1, BeforeDrawBackColor = 2, BeforeDrawImageBackground = 4, BeforeDrawBorders = 8, BeforeDrawTheme = 16, BeforeDrawForeground = 32, BeforeDrawImage = 64, BeforeDrawChildElements = 128, BeforeDrawFocus = 256, AfterDrawElement = 512, AfterDrawFocus = 1024 }

    internal static class BorderStyles
    {
        /// <summary>The closest WinForms border for an element border style.</summary>
        internal static System.Windows.Forms.BorderStyle ToWinForms(UIElementBorderStyle style, System.Windows.Forms.BorderStyle fallback)
        {
            switch (style)
            {
                case UIElementBorderStyle.Default: return fallback;
                case UIElementBorderStyle.None: return System.Windows.Forms.BorderStyle.None;
                case UIElementBorderStyle.Inset: case UIElementBorderStyle.Raised: case UIElementBorderStyle.Etched: return System.Windows.Forms.BorderStyle.Fixed3D;
                default: return System.Windows.Forms.BorderStyle.FixedSingle;
            }
        }
    }
}
