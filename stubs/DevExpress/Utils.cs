// Stand-in for DevExpress.Utils, DevExpress.LookAndFeel and DevExpress.Skins: appearance objects applied to WinForms controls.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DevExpress.Utils
{
    public enum FormatType { None, Numeric, DateTime, Custom }
    public enum HorzAlignment { Default, Near, Center, Far }
    public enum VertAlignment { Default, Top, Center, Bottom }

    public class AppearanceOptions
    {
        internal Action Changed;
        bool useBackColor, useBorderColor, useFont, useForeColor, useTextOptions;
        public bool UseBackColor { get => useBackColor; set { useBackColor = value; Changed?.Invoke(); } }
        public bool UseBorderColor { get => useBorderColor; set { useBorderColor = value; Changed?.Invoke(); } }
        public bool UseFont { get => useFont; set { useFont = value; Changed?.Invoke(); } }
        public bool UseForeColor { get => useForeColor; set { useForeColor = value; Changed?.Invoke(); } }
        public bool UseTextOptions { get => useTextOptions; set { useTextOptions = value; Changed?.Invoke(); } }
    }

    public class TextOptions
    {
        internal Action Changed;
        HorzAlignment h; VertAlignment v;
        public HorzAlignment HAlignment { get => h; set { h = value; Changed?.Invoke(); } }
        public VertAlignment VAlignment { get => v; set { v = value; Changed?.Invoke(); } }
    }

    /// <summary>Colours and font of a control part; a value counts only when its Use* option is on.</summary>
    public class AppearanceObject
    {
        public event Action Changed;
        Color backColor = Color.Empty, backColor2 = Color.Empty, borderColor = Color.Empty, foreColor = Color.Empty;
        Font font;
        LinearGradientMode gradientMode = LinearGradientMode.Horizontal;

        public AppearanceObject()
        {
            Options = new AppearanceOptions { Changed = Raise };
            TextOptions = new TextOptions { Changed = Raise };
        }

        void Raise() { Changed?.Invoke(); }

        public Color BackColor { get => backColor; set { backColor = value; Raise(); } }
        public Color BackColor2 { get => backColor2; set { backColor2 = value; Raise(); } }
        public Color BorderColor { get => borderColor; set { borderColor = value; Raise(); } }
        public Color ForeColor { get => foreColor; set { foreColor = value; Raise(); } }
        public Font Font { get => font ?? System.Windows.Forms.Control.DefaultFont; set { font = value; Raise(); } }
        public LinearGradientMode GradientMode { get => gradientMode; set { gradientMode = value; Raise(); } }
        public AppearanceOptions Options { get; }
        public TextOptions TextOptions { get; }

        internal bool HasBackColor => Options.UseBackColor && !backColor.IsEmpty;
        internal bool HasForeColor => Options.UseForeColor && !foreColor.IsEmpty;
        internal bool HasFont => Options.UseFont && font != null;
        internal bool HasBorderColor => Options.UseBorderColor && !borderColor.IsEmpty;

        /// <summary>Copies the set colours and font onto a WinForms control.</summary>
        internal void ApplyTo(System.Windows.Forms.Control c)
        {
            if (HasBackColor) c.BackColor = backColor;
            if (HasForeColor) c.ForeColor = foreColor;
            if (HasFont) c.Font = font;
        }

        /// <summary>Fills a rectangle with the back colour, or the gradient to BackColor2 when one is set.</summary>
        internal bool FillBackground(Graphics g, Rectangle r)
        {
            if (!HasBackColor || r.Width <= 0 || r.Height <= 0) return false;
            if (backColor2.IsEmpty)
                using (var b = new SolidBrush(backColor)) g.FillRectangle(b, r);
            else
                using (var b = new LinearGradientBrush(r, backColor, backColor2, gradientMode)) g.FillRectangle(b, r);
            return true;
        }

        /// <summary>
        /// This stub copies the colours, the font, the gradient mode and only the UseBackColor,
        /// UseForeColor and UseFont options, unlike DevExpress's AppearanceObject, which also
        /// carries over the border colour option, the text options and the alignment.
        /// </summary>
        internal AppearanceObject Clone()
        {
            var a = new AppearanceObject { backColor = backColor, backColor2 = backColor2, borderColor = borderColor, foreColor = foreColor, font = font, gradientMode = gradientMode };
            a.Options.UseBackColor = Options.UseBackColor; a.Options.UseForeColor = Options.UseForeColor; a.Options.UseFont = Options.UseFont;
            return a;
        }
    }

    /// <summary>How a value is shown: FormatString is a .NET format ("n2", "c", "dd/MM/yyyy").</summary>
    public class FormatInfo
    {
        public string FormatString { get; set; } = "";
        public FormatType FormatType { get; set; }

        public string Format(object value)
        {
            if (value == null || value == DBNull.Value) return "";
            if (FormatType != FormatType.None && !string.IsNullOrEmpty(FormatString) && value is IFormattable f)
                return FormatString.Contains("{") ? string.Format(FormatString, value) : f.ToString(FormatString, null);
            return Convert.ToString(value);
        }
    }
}

namespace DevExpress.LookAndFeel
{
    public enum LookAndFeelStyle { Flat = 0, UltraFlat = 1, Style3D = 2, Office2003 = 3, WindowsXP = 4, Skin = 5 }

    /// <summary>Style of a control; a control that does not use its own look follows Default.</summary>
    public class UserLookAndFeel
    {
        public static UserLookAndFeel Default { get; } = new UserLookAndFeel();
        internal event Action Changed;
        LookAndFeelStyle style = LookAndFeelStyle.Skin;
        bool useDefault = true, useXP;
        public string SkinName { get; set; } = "";
        public LookAndFeelStyle Style { get => style; set { style = value; Changed?.Invoke(); } }
        public bool UseDefaultLookAndFeel { get => useDefault; set { useDefault = value; Changed?.Invoke(); } }
        public bool UseWindowsXPTheme { get => useXP; set { useXP = value; Changed?.Invoke(); } }

        public void SetSkinStyle(string skinName)
        {
            SkinName = skinName;
            Style = LookAndFeelStyle.Skin;
        }

        /// <summary>The style in force: this one's, or the default's when UseDefaultLookAndFeel is on.</summary>
        internal LookAndFeelStyle ActiveStyle => useDefault && this != Default ? Default.Style : style;
    }
}

namespace DevExpress.Skins
{
    public static class SkinManager
    {
        internal static bool FormSkinsEnabled;
        public static void EnableFormSkins() { FormSkinsEnabled = true; }
        public static void DisableFormSkins() { FormSkinsEnabled = false; }
    }
}
