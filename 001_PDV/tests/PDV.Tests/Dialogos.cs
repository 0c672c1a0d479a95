using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace PDV.Tests
{
    /// <summary>
    /// Answers the modal dialogs the code opens while a test waits on it: each new dialog gets the next step;
    /// once the steps run out, a dialog is closed with OK (message boxes, confirmations).
    /// </summary>
    static class Dialogos
    {
        public static Timer Responder(params Action<Form>[] passos)
        {
            var vistos = new HashSet<Form>();
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                var dialogo = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible && !vistos.Contains(f));
                if (dialogo == null) return;
                vistos.Add(dialogo);
                if (vistos.Count <= passos.Length) passos[vistos.Count - 1](dialogo);
                else dialogo.DialogResult = DialogResult.OK;
            };
            timer.Start();
            return timer;
        }

        /// <summary>Types into the form's fields and runs one of its own methods, as its keys and buttons do.</summary>
        public static object Executar(Form tela, string metodo, params (string Campo, string Texto)[] campos)
        {
            foreach (var c in campos)
                ((Control)tela.GetType().GetField(c.Campo, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(tela)).Text = c.Texto;
            return tela.GetType().GetMethod(metodo, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tela, null);
        }
    }
}
