// Stand-in for DevExpress.LookAndFeel, DevExpress.Skins and DevExpress.UserSkins: the look-and-feel
// settings are kept but change nothing (plain WinForms drawing); skin registration succeeds.
using System;
using System.ComponentModel;

namespace DevExpress.LookAndFeel
{
    public enum LookAndFeelStyle { Flat, UltraFlat, Style3D, Office2003, Skin }

    public class UserLookAndFeel
    {
        public static UserLookAndFeel Default { get; } = new UserLookAndFeel();
        public event EventHandler StyleChanged;
        public LookAndFeelStyle Style { get; set; } = LookAndFeelStyle.Skin;
        public bool UseDefaultLookAndFeel { get; set; } = true;
        public bool UseWindowsXPTheme { get; set; }
        public string SkinName { get; set; } = "";
        public UserLookAndFeel ActiveLookAndFeel => UseDefaultLookAndFeel && this != Default ? Default : this;
        public string ActiveSkinName => ActiveLookAndFeel.SkinName;
        public LookAndFeelStyle ActiveStyle => ActiveLookAndFeel.Style;
        public void SetSkinStyle(string skinName) { SkinName = skinName; Style = LookAndFeelStyle.Skin; UseDefaultLookAndFeel = false; StyleChanged?.Invoke(this, EventArgs.Empty); }
        public void SetDefaultStyle() { UseDefaultLookAndFeel = true; StyleChanged?.Invoke(this, EventArgs.Empty); }
        public void Reset() => SetDefaultStyle();
    }

    public class DefaultLookAndFeel : Component
    {
        public DefaultLookAndFeel() { }
        public DefaultLookAndFeel(IContainer container) { container?.Add(this); }
        public UserLookAndFeel LookAndFeel => UserLookAndFeel.Default;
    }
}

namespace DevExpress.Skins
{
    public class SkinContainer
    {
        public SkinContainer(string name) { SkinName = name; }
        public string SkinName { get; }
    }

    public class SkinContainerCollection : System.Collections.Generic.List<SkinContainer> { }

    public class SkinManager
    {
        public static SkinManager Default { get; } = new SkinManager();
        public SkinContainerCollection Skins { get; } = new SkinContainerCollection();
        public static bool AllowFormSkins { get; private set; }
        /// <summary>
        /// Only the flag is set in this stub, and nothing in this file reads it; in DevExpress,
        /// EnableFormSkins makes XtraForm windows draw a skinned title bar and border.
        /// </summary>
        public static void EnableFormSkins() => AllowFormSkins = true;
        public static void DisableFormSkins() => AllowFormSkins = false;
        /// <summary>
        /// The assembly is ignored in this stub; the DevExpress RegisterAssembly adds the skins
        /// that assembly contains to the registered skins.
        /// </summary>
        public void RegisterAssembly(System.Reflection.Assembly a) { }
        internal void Add(string name) { if (!Skins.Exists(s => s.SkinName == name)) Skins.Add(new SkinContainer(name)); }
    }
}

namespace DevExpress.UserSkins
{
    /// <summary>Registers the names of the extra skins (they draw as the default look here).</summary>
    public class BonusSkins
    {
        public static void Register()
        {
            foreach (var n in new[] { "Caramel", "Money Twins", "Lilian", "The Asphalt World", "iMaginary", "Black", "Blue", "Coffee", "Liquid Sky", "London Liquid Sky", "Glass Oceans", "Stardust", "McSkin", "Summer 2008", "Pumpkin", "Springtime", "Darkroom", "Foggy", "Seven", "Sharp" })
                DevExpress.Skins.SkinManager.Default.Add(n);
        }
    }
}

namespace DevExpress.BonusSkins { public class BonusSkinsMarker { } }
