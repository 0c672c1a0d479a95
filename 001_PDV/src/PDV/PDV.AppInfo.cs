/*
 * Holds application-wide state in static fields behind plain get/set properties: the emitter, work
 * mode, server and local paths, user, MovimentoID, configuration, terminal and NF-e service
 * settings. Any code in the process can assign or read these, so each value stays at its type
 * default until something sets it. The exceptions are the NFC-e DANFE print settings, which are
 * built when the class loads, and the version string, which is read from the executing assembly on
 * each access.
 */
using System;
using System.Reflection;
using NFe.Utils;
using NFe.Danfe.Base.NFCe;

namespace PDV
{
    public static class AppInfo
    {
        private static bool _debug;
        private static PDV.Interfaces.IEmissor _emissor;
        private static ModoTrabalho _modoTrabalho;
        private static String _servidor;
        private static String _localNFePdv;
        private static Modelos.Usuario _usuario;
        private static int _movimentoId;
        private static Modelos.Configuracao _configuracao;
        private static Modelos.Terminal _terminal;
        // Danfe Nfc-e
        public static ConfiguracaoDanfeNfce ConfigDANFe = new ConfiguracaoDanfeNfce(NFe.Danfe.Base.NfceDetalheVendaNormal.ResumoCompleto, NFe.Danfe.Base.NfceDetalheVendaContigencia.ResumoCompleto, null, true, 4.5f, 4.5f, NFe.Danfe.Base.NfceModoImpressao.TouchScreen, false, NFe.Danfe.Base.NfceLayoutQrCode.UrlChaveAcesso, VersaoQrCode.V100);
        // Nfe
        private static ConfiguracaoServico _configNfe;
        private static bool _devMode;

        public static bool Debug
        {
            get { return _debug; }
            set { _debug = value;}
        }

        /// <summary>
        /// Null until a caller assigns an implementation, so it must be set before anything emits
        /// through it.
        /// </summary>
        public static PDV.Interfaces.IEmissor Emissor
        {
            get { return _emissor; }
            set { _emissor = value; }
        }

        /// <summary>
        /// Work modes by name, as the synchronization compares them.
        /// </summary>
        public static class ModosTrabalho
        {
            /// <summary>
            /// Aliases the enum member so callers can compare against
            /// AppInfo.ModosTrabalho.TelaDoCaixa; being const, its value is copied into referencing
            /// code at compile time.
            /// </summary>
            public const ModoTrabalho TelaDoCaixa = PDV.ModoTrabalho.TelaDoCaixa;
        }

        public static ModoTrabalho ModoTrabalho
        {
            get { return _modoTrabalho; }
            set { _modoTrabalho = value; }
        }

        public static string Servidor
        {
            get { return _servidor; }
            set { _servidor = value; }
        }

        public static string Local
        {
            get { return _localNFePdv; }
            set { _localNFePdv = value; }
        }

        public static Modelos.Usuario Usuario
        {
            get { return _usuario; }
            set { _usuario = value; }
        }

        public static int MovimentoID
        {
            get { return _movimentoId; }
            set { _movimentoId = value; }
        }

        public static Modelos.Configuracao Configuracao
        {
            get { return _configuracao; }
            set { _configuracao = value; }
        }

        public static Modelos.Terminal Terminal
        {
            get { return _terminal; }
            set { _terminal = value; }
        }

        /// <summary>
        /// Null until assigned; unlike ConfigDANFe it has no initializer.
        /// </summary>
        public static ConfiguracaoServico ConfigNFe
        {
            get { return _configNfe; }
            set { _configNfe = value; }
        }

        public static bool DevMode
        {
            get { return _devMode; }
            set { _devMode = value; }
        }

        public static string VersaoEXE
        {
            get
            {
                return Assembly.GetExecutingAssembly().GetName().Version.ToString();
            }
        }
    }
}
