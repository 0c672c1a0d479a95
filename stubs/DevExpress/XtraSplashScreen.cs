// Stand-in for DevExpress.XtraSplashScreen: one splash form at a time, shown over the screen while the caller keeps working.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace DevExpress.XtraSplashScreen
{
    /// <summary>Base of a splash form; ProcessCommand receives what SendCommand sends.</summary>
    public class SplashScreen : XtraForm
    {
        public SplashScreen()
        {
            FormBorderStyle = FormBorderStyle.None;
            StartPosition = FormStartPosition.CenterScreen;
            ShowInTaskbar = false;
            TopMost = true;
        }

        public virtual void ProcessCommand(Enum cmd, object arg) { }
    }

    /// <summary>Default is the manager of the open splash, and null while none is open.</summary>
    public class SplashScreenManager
    {
        readonly Form splash;

        SplashScreenManager(Form splash) { this.splash = splash; }

        public static SplashScreenManager Default { get; private set; }

        public object ActiveSplashFormTypeInfo => splash.IsDisposed ? null : splash.GetType();

        public static void ShowForm(Form parentForm, Type splashFormType, bool useFadeIn, bool useFadeOut, bool throwExceptionIfAlreadyOpened)
        {
            if (Default != null)
            {
                if (throwExceptionIfAlreadyOpened) throw new InvalidOperationException("Splash form has already been opened.");
                return;
            }
            var form = (Form)Activator.CreateInstance(splashFormType);
            if (parentForm != null) { form.StartPosition = FormStartPosition.CenterParent; form.Owner = parentForm; }
            Default = new SplashScreenManager(form);
            form.Show();
            Atualizar(form);
        }

        public static void CloseForm() => CloseForm(false);

        public static void CloseForm(bool throwExceptionIfAlreadyClosed)
        {
            var atual = Default;
            if (atual == null)
            {
                if (throwExceptionIfAlreadyClosed) throw new InvalidOperationException("Splash form has already been closed.");
                return;
            }
            Default = null;
            atual.splash.Close();
            atual.splash.Dispose();
            Application.DoEvents();
        }

        public void SendCommand(Enum cmd, object arg)
        {
            if (splash.IsDisposed) return;
            (splash as SplashScreen)?.ProcessCommand(cmd, arg);
            Atualizar(splash);
        }

        /// <summary>Paints the splash now: the caller keeps the UI thread busy while it shows.</summary>
        static void Atualizar(Form form)
        {
            form.Refresh();
            Application.DoEvents();
        }
    }
}
