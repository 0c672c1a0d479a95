/*
 * Boots the point-of-sale desktop app, and the steps must run in this order. It turns on debug
 * logging when asked, sets the pt-BR culture and the DevExpress skin, and makes sure database
 * settings exist. It reads the work mode and server addresses from the INI file, checks the
 * connection, applies embedded SQL migrations and loads the configuration. In offline mode it also
 * pulls master data from the server. It then resolves the terminal, picks an NFe or ECF emitter
 * and starts Hangfire with an OWIN host on port 16000. After login it starts the TEF managers,
 * ensures an open cash movement and runs the main form.
 */
using PDV.GerenciadorTEF;
using PDV.Modelos;
using System;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Skins;
using NFe.Classes.Informacoes.Total;
using PDV.Emissor;
using Owin;
using System.Net;
using System.Net.Security;
using Hangfire;
using Microsoft.Owin.Hosting;
using Hangfire.MySql;
using Hangfire.Common;
using DevExpress.XtraEditors;
using DbUp.Engine;
using DbUp;
using DevExpress.Utils;

namespace PDV
{
    static class Program
    {
        /// <summary>
        /// Hangfire server created in Main and kept in a static field so it stays referenced for
        /// the life of the process; it stays null if the job setup throws before it is built.
        /// </summary>
        public static BackgroundJobServer jobServer;

        /// <summary>
        /// Ponto de entrada principal para o aplicativo.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            if (args != null && args.Length > 0)
            {
                // The match is exact and case-sensitive, so "-debug" does not turn on debug
                // logging; every other argument is ignored.
                if (Array.Exists(args, ig => ig == "-DEBUG"))
                {
                    AppInfo.Debug = true;
                    Util.Debug("-DEBUG encontrado, ativando log de depuração...");
                }
            }

            Util.Debug("Inicializando o aplicativo...");
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            // Both handlers go to ShowException. The AppDomain handler sees exceptions no one
            // caught on any thread, while ThreadException covers Windows Forms UI-thread
            // exceptions; it must be hooked before the first form runs.
            AppDomain.CurrentDomain.UnhandledException += (object sender, UnhandledExceptionEventArgs e) => ShowException(e.ExceptionObject);
            Application.ThreadException += (object sender, ThreadExceptionEventArgs e) => ShowException(e.Exception);

            Util.Debug("Definindo configurações de idioma, aparência e visual...");
            // Setting both cultures makes parsing and formatting use Brazilian rules, for example
            // 1234.5 formats as "1.234,5" and dates as day/month/year.
            var ci = new CultureInfo("pt-BR");
            Thread.CurrentThread.CurrentUICulture = ci;
            Thread.CurrentThread.CurrentCulture = ci;//aqui ele faz a conversão para a nova cultura
            Util.Debug("Definindo aparencia, idioma, e visual...");
            SkinManager.DisableFormSkins();
            DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("Office 2016");
            DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = "Office 2016";

                SkinManager.EnableFormSkins();

            // Only the presence of PDV.ini is checked here; its contents are read later through
            // Util.GetArquivoConfig.
            if (!File.Exists(Path.Combine(Application.StartupPath, "PDV.ini")))
            {
                Util.Debug(@"Arquivo de configurações PDV.ini não encontrado, abrindo janela de configurações do banco de dados...");
                using (var frmp = new frmParametrosDB())
                {
                    var retParam = XtraMessageBox.Show(@"O sistema foi inicializado pela primeira vez, será necessário realizar a configuração do banco de dados", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);

                    // Any result other than OK, including closing the window, ends the process
                    // with exit code 0.
                    if (frmp.ShowDialog() != DialogResult.OK)
                    {
                        Util.Debug(@"Configurações do banco de dados não realizada, encerrando a aplicação...");
                        retParam = XtraMessageBox.Show(@"Não foi possível prosseguir, configurações do banco de dados não realizada", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        Environment.Exit(0);
                    }
                }
            }
            // se não conseguir conexão, deve sair pois todo restante do sistema depende do banco
            VerificarLocalESenha();

            Util.Debug("Validando conexão com o banco de dados em produção...");
            // The check runs behind a splash; any exception it throws shows the reason and ends
            // the process, because every later step needs the database at AppInfo.Local.
            Util.ExecutarComSplash("Conectando ao banco de dados...", () => {
                try
                {
                    var conexaoValida = Util.ValidarConexao(AppInfo.Local);
                }
                catch (Exception ex)
                {
                    Util.Debug("Conexão não autorizada...");
                    var retorno = XtraMessageBox.Show("Não foi possível estabelecer conexão com o banco de dados:" + Environment.NewLine + "Motivo: " + ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    Environment.Exit(0);
                }
            });

            // Runs only after the connection check succeeds; migration failures are reported
            // inside AtualizarBanco and do not stop startup.
            Util.ExecutarComSplash("Verificando atualizações de banco de dados...", () => { AtualizarBanco(); });

            Util.Debug("Carregando parâmetros do sistema...");
            Util.ExecutarComSplash("Carregando parâmetros do sistema...", () =>
            {
                Sincronizacao.SincronizarConfiguracao(false);
            });

            Util.Debug("Puxando configuração default...");
            // Read after SincronizarConfiguracao so the configuration reflects what was just
            // synchronized.
            AppInfo.Configuracao = Configuracao.GetConfiguracao();

            // When no configuration exists, the parameters form is shown and the configuration is
            // reloaded only on OK; if it is still null afterwards, the app exits.
            if (AppInfo.Configuracao == null)
            {
                Util.Debug("Não foi possível carregar as configurações default, inicializando cadastro...");
                using (var frmpconf = new frmParametros())
                {
                    if (frmpconf.ShowDialog() == DialogResult.OK)
                    {
                        AppInfo.Configuracao = Configuracao.GetConfiguracao();
                    }

                    if (AppInfo.Configuracao == null)
                    {
                        Util.Debug("Inicialização de configurações falhou, inicialização encerrada...");
                        var retorno = XtraMessageBox.Show("Erro ao inicializar configurações");
                        Environment.Exit(0);
                    }
                }
            }

            // Offline terminals copy users, products, clients, titles, payment plans, cities and
            // terminals before the terminal is resolved below, so CarregarTerminal can find this
            // terminal in the local database.
            if (AppInfo.ModoTrabalho == ModoTrabalho.Offline)
            {
                Util.Debug("Modo de trabalho OFFLINE, sincronizando com o servidor...");

                Util.ExecutarComSplash("Sincronizando...", () =>
                {
                    Util.Debug("Sincronizando Usuários...");
                    Util.AlterarTextoSplash("Sincronizando Usuários...");
                    Sincronizacao.SincronizarUsuarios(false);

                    Util.Debug("Sincronizando produtos...");
                    Util.AlterarTextoSplash("Sincronizando produtos...");
                    Sincronizacao.SincronizarProdutos(false);

                    Util.Debug("Sincronizando clientes...");
                    Util.AlterarTextoSplash("Sincronizando clientes...");
                    Sincronizacao.SincronizarClientes(false);

                    Util.Debug("Sincronizando titulos...");
                    Util.AlterarTextoSplash("Sincronizando titulos...");
                    Sincronizacao.SincronizarTitulos(false);

                    Util.Debug("Sincronizando planos de pagamento...");
                    Util.AlterarTextoSplash("Sincronizando planos de pagamento...");
                    Sincronizacao.SincronizarPlanosPag(false);

                    Util.Debug("Sincronizando cidades...");
                    Util.AlterarTextoSplash("Sincronizando cidades...");
                    Sincronizacao.SincronizarCidades(false);

                    Util.Debug("Sincronizando terminais...");
                    Util.AlterarTextoSplash("Sincronizando terminais...");
                    Sincronizacao.SincronizarTerminais(false);
                });
            }

            // A cancelled terminal dialog throws out of CarregarTerminal; nothing in Main catches
            // it, so it reaches the UnhandledException handler.
            CarregarTerminal();

            // The comparison is exact and uppercase; any other value leaves AppInfo.Emissor
            // unchanged, and that value is what frmInicializacao receives.
            if (AppInfo.Terminal.ModoTrabalhoFiscal == "NFE")
            {
                Util.Debug("Criando classe de emissão de NFe...");
                AppInfo.Emissor = new EmissorNFe();
            }
            else if (AppInfo.Terminal.ModoTrabalhoFiscal == "ECF")
            {
                Util.Debug("Criando classe de emissão de ECF...");
                AppInfo.Emissor = new EmissorECF();
            }
            else
            {
                Util.Debug($@"Modo de trabalho fiscal desconhecido: {AppInfo.Terminal.ModoTrabalhoFiscal}");
            }

            Util.Debug("Chamando tela de inicialização...");
            var frminici = new frmInicializacao(AppInfo.Emissor);
            var ret = frminici.ShowDialog();

            // Loopback address for the local web host; the machine-name address added below lets
            // other machines on the network reach the same port.
            var api_url = @"http://localhost:16000";

            try
            {
                // Hangfire keeps its tables, prefixed "Hangfire", in a "hangfire" database on
                // AppInfo.Local. The storage must be set before the BackgroundJobServer and
                // RecurringJob calls, because both use this global configuration.
                GlobalConfiguration.Configuration.UseStorage(
                new MySqlStorage(
                    String.Format(@"Server={0};Database=hangfire;Uid=<usuario>;Pwd=<senha>;Allow User Variables=True", AppInfo.Local)
                    , new MySqlStorageOptions
                    {
                        TablesPrefix = "Hangfire"
                    }
                ));

                var startOptions = new StartOptions() { Urls = { api_url } };

                startOptions.Urls.Add(String.Format(@"http://{0}:16000", Environment.MachineName));

                jobServer = new BackgroundJobServer();

                var appoi = WebApp.Start<Startup>(options: startOptions);
                

                // Recurring jobs are registered only in offline mode and fire every minute. They
                // pass true where the startup sync passed false.
                if (AppInfo.ModoTrabalho == ModoTrabalho.Offline)
                {
                    RecurringJob.AddOrUpdate(() => Sincronizacao.SincronizarProdutos(true), Cron.Minutely);
                    RecurringJob.AddOrUpdate(() => Sincronizacao.SincronizarClientes(true), Cron.Minutely);
                }

            }
            catch (Exception ex)
            {
                // A failure anywhere in this block (storage, job server, web host or job
                // registration) only shows a message; startup goes on to the login without the
                // API.
                XtraMessageBox.Show(string.Format("Erro de inicialização do JOBS, API desabilitada: {0}", ex.Message), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            
            Util.Debug("Chamando tela de login...");
            var login = new frmLogin();
            // If the login is not confirmed, Main returns without running the main form and the
            // application ends.
            if (login.ShowDialog() == DialogResult.OK)
            {
                // Added after login. From then on a certificate is accepted only when the SSL
                // policy check reports no errors.
                ServicePointManager.ServerCertificateValidationCallback += (sender, certificate, chain, sslPolicyErrors) => sslPolicyErrors == SslPolicyErrors.None;
                // Runs under a splash. On the path with no open movement, ObterTitulosTEF closes
                // the splash itself before it shows any dialog.
                Util.ExecutarComSplash(ObterTitulosTEF);

                // Debug mode comes from app.ini, which is a separate file from the PDV.ini checked
                // at startup.
                AppInfo.DevMode = new ArquivoINI(Path.Combine(Application.StartupPath, "app.ini")).Ler("appinfo", "debug") == "true";

                Util.Debug("Chamando janela principal...");
                Application.Run(new frmPrincipal());
            }
        }


        /// <summary>
        /// Resolves AppInfo.Terminal from the "caixa" key in section "terminalinfo". An empty key
        /// opens the terminal form and saves the chosen ID. A stored ID that is not in the database
        /// is cleared, and the method calls itself to reach the form. Every exception is wrapped
        /// with a "Terminal: " prefix. So a cancel after a stale ID gives "Terminal: Terminal:
        /// Operação cancelada pelo usuario!", because the inner and the outer call each add the
        /// prefix.
        /// </summary>
        public static void CarregarTerminal()
        {
            try
            {
                var arquivoINI = Util.GetArquivoConfig();

                var vtermial = Util.GetArquivoConfig().Ler("terminalinfo", "caixa");

                if (string.IsNullOrEmpty(vtermial))
                {
                    using (var frmTerm = new frmParametroTerminal()) 
                    {
                        if (frmTerm.ShowDialog() == DialogResult.OK)
                        {
                            arquivoINI.Gravar("terminalinfo", "caixa", frmTerm.Terminal.ID.ToString());

                            AppInfo.Terminal = frmTerm.Terminal;
                            return;
                        }

                        // Reached when the form is closed or cancelled without OK; the catch below
                        // wraps this message.
                        throw new Exception("Operação cancelada pelo usuario!");
                    }
                }

                AppInfo.Terminal = Terminal.CarregarTerminal(vtermial);

                if (AppInfo.Terminal == null) // SE ELE NAO ACHOU NO BANCO GERA A COM O NOVO TERMINAL CASOS DE BANCOS ZERADOS
                {
                    // Clearing the key makes the recursive call take the empty-key branch and open
                    // the terminal form.
                    arquivoINI.Gravar("terminalinfo", "caixa", "");
                    CarregarTerminal();
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Terminal: {0}", ex.Message));
            }

        }

        /// <summary>
        /// Sets AppInfo.ModoTrabalho, AppInfo.Local and AppInfo.Servidor from the INI file; the
        /// connection check, migrations, sync and Hangfire all read these values.
        /// </summary>
        public static void VerificarLocalESenha()
        {
            Util.Debug("Lendo informações de ambiente informadas...");
            var arquivoINI = Util.GetArquivoConfig();

            Util.Debug("Lendo tipo de trabalho do arquivo de configurações...");
            var localSalvo = arquivoINI.Ler("localoffline", "offline");

            if (string.IsNullOrEmpty(localSalvo))
            {
                localSalvo = "OFFLINE";
            }

            Util.Debug(string.Format("Tipo de trabalho: {0}", localSalvo));
            // The stored text must name a ModoTrabalho member, in any case, or this throws. An
            // empty or missing key falls back to "OFFLINE" just above.
            AppInfo.ModoTrabalho = (ModoTrabalho)Enum.Parse(typeof(ModoTrabalho), localSalvo, true);

            // Offline uses one address for both the local and the server database. Online uses
            // loopback for the local database and reads the server from the "server" section. Both
            // branches read a key named "serverOffline", but from different sections.
            if (AppInfo.ModoTrabalho == ModoTrabalho.Offline)
            {
                Util.Debug("Modo de trabalho OFFLINE, abrindo configurações locais...");
                AppInfo.Local = arquivoINI.Ler("local", "serverOffline");// pega IP offline
                AppInfo.Servidor = AppInfo.Local;
            }
            else
            {
                Util.Debug("Modo de trabalho ONLINE, abrindo configurações do servidor online...");
                AppInfo.Local = "127.0.0.1";
                AppInfo.Servidor = arquivoINI.Ler("server", "serverOffline");
            }

            
        }

        /// <summary>
        /// Uses DbUp against the "instvendas" database on AppInfo.Local. It runs the .sql resources
        /// embedded in this assembly, leaving out any whose name contains "Init.sql". DbUp records
        /// the scripts it has run in its journal, so each new script runs once, in name order.
        /// </summary>
        static void AtualizarBanco()
        {
            try
            {
                var upgrader = DeployChanges.To
                    .MySqlDatabase(Util.GetConnectionString(AppInfo.Local, "instvendas"))
                    .LogScriptOutput()
                    .WithScriptsEmbeddedInAssembly(
                        Assembly.GetExecutingAssembly(),
                        file => Path.GetExtension(file) == ".sql" && !file.Contains("Init.sql"))
                    .Build();

                var result = upgrader.PerformUpgrade();

                // A failed upgrade is only reported, and startup continues; the message shows
                // DbUp's error when it has one.
                if (!result.Successful)
                {
                    var retorno = XtraMessageBox.Show(string.Format("Alterações não aplicadas {0}", result.Error?.Message), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch(Exception ex)
            {
                // An exception while building or running the upgrade is shown the same way and
                // also does not stop startup.
                var retorno = XtraMessageBox.Show(string.Format("Atualização do banco falhou {0}", ex.Message), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Starts each TEF manager once per distinct manager name, leaving out empty names and
        /// "Nenhum". For titles with managers A, A and B, InicializarGP runs for A and B. It then
        /// looks for the logged-in user's open cash movement and stores its ID when one is found.
        /// With no open movement, it requires a linked financial account and a confirmed
        /// cash-opening form, or the process exits.
        /// </summary>
        static void ObterTitulosTEF()
        {
            // obtendo inicializa os Gerenciadores de cada Titulo
            var titulos = Titulo.CarregarTitulosTEF();
            var titulosGP = titulos.Where(f => !string.IsNullOrEmpty(f.GerenciadorTEF) && f.GerenciadorTEF != "Nenhum").GroupBy(g => g.GerenciadorTEF).ToList(); //somente os que tem gerenciador
            if (titulosGP.Count > 0)
            {
                Util.AlterarTextoSplash("Inicializando GP...");
                foreach (var grupo in titulosGP)
                {
                    TEF.InicializarGP(grupo.Key);
                }
            }

            Util.Debug("Carregando movimento em aberto...");
            Util.AlterarTextoSplash("Verificando caixas abertos...");

            var movimento = Movimento.CarregarMovimentoAberto(AppInfo.Usuario.ID);
            if (movimento == null)
            {
                Util.Debug("Movimento do usuario não localizado nos Movimentos Abertos");
                // The splash is closed first so the message box and the opening form that follow
                // are not covered by it.
                DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm();
                // Without an account code, receipts cannot be posted, so the app exits before it
                // offers to open a cash movement.
                if (string.IsNullOrEmpty(AppInfo.Usuario.CodigoConta))
                {
                    Util.Debug("Usuário não vinculado a uma conta financeira...");
                    XtraMessageBox.Show(string.Format("O operador {0} não foi vinculado a uma conta financeira para lançamento dos valores de recebimento, solicite essa informação com o seu gestor",
                                                      AppInfo.Usuario.NomeUsuario), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error);

                    Environment.Exit(0);
                }

                Util.Debug("Não foi encontrado movimento em aberto para este usuário, inicializando abertura de caixa...");
                var frmabc = new frmAberturaCaixa();

                if (frmabc.ShowDialog() != DialogResult.OK)
                {
                    Util.Debug("Sem movimento não é possível continuar a inicialização, encerrando...");
                    Environment.Exit(0);
                }
            }
            else
            {
                Util.Debug($"Movimento encontrado {movimento.ID} para este usuário");
                AppInfo.MovimentoID = movimento.ID;
            }
        }


        /// <summary>
        /// Shared by both unhandled-exception handlers. An object that is not an Exception is
        /// wrapped in a NotSupportedException whose message names it. The message is shown and then
        /// written to the text log; the stack trace is not part of either.
        /// </summary>
        static void ShowException(object c)
        {
            var ex = c as Exception;
            if (ex == null)
            {
                ex = new NotSupportedException("unhandled exception in " + c.ToString());
            }
            var retorno = XtraMessageBox.Show(ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
            Util.GerarLogTXT(ex.Message.ToString());
        }
    }
}
