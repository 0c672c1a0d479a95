using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.Resources;

namespace PDV.Properties
{
    [GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")]
    [DebuggerNonUserCode]
    internal class Resources
    {
        private static ResourceManager resourceMan;
        private static CultureInfo resourceCulture;

        internal Resources()
        {
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new ResourceManager("PDV.Properties.Resources", typeof(Resources).Assembly);

                return resourceMan;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static Bitmap Atencao_16x16 => (Bitmap)ResourceManager.GetObject("Atencao_16x16", resourceCulture);

        internal static Bitmap Desconto_48x48 => (Bitmap)ResourceManager.GetObject("Desconto_48x48", resourceCulture);

        internal static Bitmap fundo => (Bitmap)ResourceManager.GetObject("fundo", resourceCulture);

        internal static Bitmap Info_16x16 => (Bitmap)ResourceManager.GetObject("Info_16x16", resourceCulture);

        internal static Bitmap Info_24x24 => (Bitmap)ResourceManager.GetObject("Info_24x24", resourceCulture);

        internal static Bitmap Login_24x24 => (Bitmap)ResourceManager.GetObject("Login_24x24", resourceCulture);

        internal static Bitmap Login_24x241 => (Bitmap)ResourceManager.GetObject("Login_24x241", resourceCulture);

        internal static Bitmap Login_48x48 => (Bitmap)ResourceManager.GetObject("Login_48x48", resourceCulture);

        internal static Bitmap Logo => (Bitmap)ResourceManager.GetObject("Logo", resourceCulture);

        internal static Bitmap Onlin_24x24 => (Bitmap)ResourceManager.GetObject("Onlin_24x24", resourceCulture);

        internal static Bitmap Procurar_16x16 => (Bitmap)ResourceManager.GetObject("Procurar_16x16", resourceCulture);

        internal static Bitmap Splash_Gestor2017_V4 => (Bitmap)ResourceManager.GetObject("Splash_Gestor2017_V4", resourceCulture);

        internal static Bitmap Usuario_24x24 => (Bitmap)ResourceManager.GetObject("Usuario_24x24", resourceCulture);
    }
}
