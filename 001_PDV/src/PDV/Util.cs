/*
 * Shared helpers for the point-of-sale client. They cover splash-screen control around long work,
 * creation and validation of the MySQL database, money truncation and rounding, string helpers,
 * certificate lookup, permission checks, and file logging. ValidarConexao leads to
 * CriarEstruturaDB when the schema is missing, and that in turn runs the embedded script read by
 * LerResource. ExecutarComSplash wraps a callback between ExibirSplash and FecharSplash.
 * VerificarPermissao falls back to a supervisor dialog and checks the permission again for the
 * user who signs in there.
 */
using System;
using System.IO;
using System.Reflection;
using System.Linq;
using System.Windows.Forms;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Security.Cryptography.X509Certificates;
using DFe.Classes.Entidades;
using System.Diagnostics;
using DevExpress.XtraEditors;
using DevExpress.XtraSplashScreen;

namespace PDV
{
    public static class Util
    {
        /// <summary>
        /// The five prompts are in the same order as the operations handled by VerificarPermissao.
        /// </summary>
        public static readonly string[] MENSAGEM_OPERACAO =
        {
            "Deseja realmente <b>CANCELAR</b> a venda?",
            "Deseja realmente <b>CANCELAR</b> o Item?",
            "O cliente <b>SELECIONADO</b> está excedendo o credito autorizado, deseja liberar?",
            "O cliente <b>SELECIONADO</b> está em débito, deseja liberar?",
            "Deseja realmente <b>ALTERAR</b> o preço de venda?"
        };

        /// <summary>
        /// Does nothing when no splash is open or the message is empty. Otherwise it sends the
        /// AlterarDescricao command to the open splash form.
        /// </summary>
        public static void AlterarTextoSplash(string msg)
        {
            if (SplashScreenManager.Default == null || SplashScreenManager.Default.ActiveSplashFormTypeInfo == null)
                return;

            if (string.IsNullOrEmpty(msg))
                return;

            SplashScreenManager.Default?
                .SendCommand(ComandoSplashEnum.AlterarDescricao, msg);
        }

        /// <summary>
        /// Descricao is set before ShowForm so a newly opened splash starts with the text. If a
        /// splash is already open, an empty message keeps its current text.
        /// </summary>
        public static void ExibirSplash(string msg = "")
        {
            frmSplash.Descricao = msg;

            if (SplashScreenManager.Default == null || SplashScreenManager.Default.ActiveSplashFormTypeInfo == null)
            {
                SplashScreenManager.ShowForm(null, typeof(frmSplash), true, true, false);
            }
            else
            {
                if (string.IsNullOrEmpty(msg))
                    return;

                SplashScreenManager.Default?
                    .SendCommand(ComandoSplashEnum.AlterarDescricao, msg);

            }
        }

        public static void FecharSplash()
        {
            SplashScreenManager.CloseForm(false);
        }

        /// <summary>
        /// The resource name gets the "PDV.Resources." prefix, so "ScriptPDV.sql" is looked up as
        /// "PDV.Resources.ScriptPDV.sql". If no resource has that name, the stream is null and the
        /// StreamReader constructor throws.
        /// </summary>
        public static string LerResource(string nome)
        {
            using (Stream stream = Assembly.GetExecutingAssembly().GetManifestResourceStream("PDV.Resources." + nome))
            {
                using (StreamReader leitor = new StreamReader(stream))
                {
                    return leitor.ReadToEnd();
                }
            }
        }

        /// <summary>
        /// Connects without a database, because pdv may not exist yet. It then creates the database
        /// and runs the whole script as one command. On any failure it rolls back and rethrows.
        /// </summary>
        public static void CriarEstruturaDB(string servidor)
        {
            string script = LerResource("ScriptPDV.sql");

            using (Conexao conexao = new Conexao())
            {
                conexao.Servidor = servidor;
                conexao.Inicializar(false);

                var transacao = conexao.Transacao();

                try
                {
                    int retorno = conexao.ExecutarQuery("CREATE DATABASE IF NOT EXISTS pdv");
                    conexao.ExecutarQuery(script);

                    transacao.Commit();
                }
                catch (Exception ex)
                {
                    transacao.Rollback();
                    throw ex;
                }
            }

        }

        public static void ExecutarComSplash(Action funcCallback)
        {
            ExecutarComSplash("", funcCallback);
        }

        /// <summary>
        /// The splash is closed on both success and failure, and any exception from the callback
        /// reaches the caller.
        /// </summary>
        public static void ExecutarComSplash(string msg = "", Action funcCallback = null)
        {
            ExibirSplash(msg);

            try
            {
                funcCallback();

                FecharSplash();
            }
            catch (Exception ex)
            {
                FecharSplash();

                throw ex;
            }
        }

        /// <summary>
        /// The configuration file is PDV.ini in the executable's folder.
        /// </summary>
        public static ArquivoINI GetArquivoConfig()
        {
            return new ArquivoINI(Path.Combine(Application.StartupPath, "PDV.ini"));
        }

        /// <summary>
        /// Cuts extra decimals toward zero. For example, 12.3456 becomes 1234.56, then 1234, then
        /// 12.34, and -12.3456 becomes -12.34.
        /// </summary>
        public static decimal Truncar(decimal valor, int decimais = 2)
        {
            valor = valor * Convert.ToDecimal(Math.Pow(10, decimais));
            valor = Math.Truncate(valor);
            valor = valor / Convert.ToDecimal(Math.Pow(10, decimais));

            return valor;
        }

        /// <summary>
        /// Truncates by default. With truncar false it uses Math.Round, which rounds midpoints to
        /// even, so 2.345 becomes 2.34 and 2.355 becomes 2.36.
        /// </summary>
        public static decimal Valor(decimal valor, int decimais = 2, bool truncar = true)
        {
            if (truncar)
                return Truncar(valor, decimais);

            return Math.Round(valor, decimais);
        }

        /// <summary>
        /// Puts half the spare width (integer division) on the left and the rest on the right. For
        /// example, "abc" centred in 8 gives two spaces, then abc, then three spaces. Text longer
        /// than tamanho is returned unchanged.
        /// </summary>
        public static string CentralizarString(this string texto, Int32 tamanho, Char charCompletar = ' ')
        {
            return texto.PadLeft(((tamanho - texto.Length) / 2) + texto.Length, charCompletar).PadRight(tamanho, charCompletar);
        }

        /// <summary>
        /// Returns true when the connection opens. An "unknown database" error creates the schema,
        /// shows a restart notice and also returns true. An unreachable-host error is replaced by a
        /// friendlier message. Every other error is rethrown as a new exception with the lowercased
        /// message.
        /// </summary>
        public static bool ValidarConexao(string servidor)
        {
            using (Conexao conexao = new Conexao())
            {
                try
                {
                    conexao.Servidor = servidor;
                    conexao.Inicializar();

                    return true;
                }
                catch (Exception ex)
                {
                    string erro = ex.Message.ToLower();
                    if (erro.IndexOf("unknown database") >= 0)
                    {
                        CriarEstruturaDB(servidor);

                        DialogResult msgExibida = XtraMessageBox.Show("Banco de dados criado com sucesso. O sistema será finalizado e deveŕa ser aberto novamente."
                            , "PDV", MessageBoxButtons.OK, MessageBoxIcon.Information);

                        return true;
                    }
                    else if (erro.IndexOf("unable to connect to any of the specified mysql hosts") >= 0)
                    {
                        erro = "Tempo de conexão expirado! Verifique o caminho do servidor";
                    }

                    throw new Exception(erro);
                }
            }
        }

        /// <summary>
        /// Encodes with ASCII, so non-ASCII characters become '?' before hashing. The result is 32
        /// uppercase hex characters.
        /// </summary>
        public static string CalcularMD5(string texto)
        {
            MD5 md5 = MD5.Create();

            byte[] inputBytes = Encoding.ASCII.GetBytes(texto);
            byte[] hash = md5.ComputeHash(inputBytes);

            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < hash.Length; i++)
            {
                sb.Append(hash[i].ToString("X2"));
            }
            return sb.ToString();
        }

        /// <summary>
        /// The store is closed in the finally block before the collection reaches the caller.
        /// </summary>
        public static X509Certificate2Collection CarregarCertificados()
        {
            X509Store store = new X509Store(StoreName.My, StoreLocation.CurrentUser);

            try
            {
                store.Open(OpenFlags.ReadOnly);
                return store.Certificates;
            }
            finally
            {
                store.Close();
            }
        }

        /// <summary>
        /// Keeps only ASCII letters and digits, so "123.456-78" becomes "12345678" and accented
        /// letters are dropped. Null or empty input gives "".
        /// </summary>
        public static string LetrasNumeros(this string entrada)
        {
            if (String.IsNullOrEmpty(entrada))
                return "";


            return Regex.Replace(entrada, @"[^a-zA-Z0-9]", "");
        }

        /// <summary>
        /// A null str stays null, because the lifted comparison is false. For example,
        /// "abcdef".Limit(3) gives "abc".
        /// </summary>
        public static string Limit(this string str, int length)
        {
            if (str?.Length > length)
                return str.Substring(0, length);

            return str;
        }

        /// <summary>
        /// Maps the operation to a flag column in usuarios and reads it for the user. A true flag
        /// grants access. Otherwise, when solicitarAutorizacao is set, a dialog asks another user
        /// to authorise. That user is checked again with solicitarAutorizacao false, so the dialog
        /// appears at most once. An unknown user, a cancelled dialog or a false flag gives false.
        /// </summary>
        public static bool VerificarPermissao(int usuarioID,
            TipoOperacaoEnum operacao, bool solicitarAutorizacao = true)
        {
            string operacaoCampo = null;

            switch (operacao)
            {
                case TipoOperacaoEnum.CancelarVenda:
                    operacaoCampo = "op_cancelarVenda";
                    break;
                case TipoOperacaoEnum.CancelarItem:
                    operacaoCampo = "op_cancelarItem";
                    break;
                case TipoOperacaoEnum.LiberarCreditoExcedido:
                    operacaoCampo = "op_excedente";
                    break;
                case TipoOperacaoEnum.LiberarInadimplente:
                    operacaoCampo = "op_inadimplente";
                    break;
                case TipoOperacaoEnum.AlterarPrecoVenda:
                    operacaoCampo = "op_alterarpreco";
                    break;
                default:
                    throw new Exception("Operação desconbecida");
            }

            using (Conexao conexao = Conexao.Inicializar(AppInfo.Local))
            {
                using (var cmdSQL = conexao.Connection.CreateCommand())
                {
                    // The column name in the query comes only from the fixed switch above, and the
                    // user code is passed as a parameter.
                    cmdSQL.CommandText = string.Format("SELECT {0} FROM usuarios WHERE usu_codigo = @codigo",
                                                            operacaoCampo);

                    cmdSQL.Parameters.AddWithValue("codigo", usuarioID);

                    using (var dtrLeitor = cmdSQL.ExecuteReader())
                    {
                        if (dtrLeitor.Read())
                        {
                            if (Convert.ToBoolean(dtrLeitor[operacaoCampo]))
                                return true;

                            if (solicitarAutorizacao)
                            {
                                frmAutorizacao frmAutorizacao = new frmAutorizacao(operacao);
                                if (frmAutorizacao.ShowDialog() == DialogResult.OK)
                                    return VerificarPermissao(frmAutorizacao.UsuarioID, operacao, false);
                            }
                            else
                                return false;
                        }
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Looks for an exact subject distinguished-name match in the current user's personal
        /// store, including invalid certificates, and returns the first serial number. A null or
        /// empty name, or no match, gives an empty string.
        /// </summary>
        public static string RetornarNumeroSerieCertificado(string nomeCertificado)
        {
            if (string.IsNullOrEmpty(nomeCertificado))
                return string.Empty;

            var store = new X509Store("MY", StoreLocation.CurrentUser);
            store.Open(OpenFlags.OpenExistingOnly);
            X509Certificate2Collection scollection =
                store.Certificates.Find(X509FindType.FindBySubjectDistinguishedName, nomeCertificado, false);

            if (scollection.Count > 0)
                return scollection[0].SerialNumber;

            return "";
        }

        public static DialogResult ConfirmarOperacao(string mensagem)
        {
            using (frmConfirmacao frmConfirmacao = new frmConfirmacao(mensagem))
            {
                return frmConfirmacao.ShowDialog();
            }
        }

        public static void Mensagem(string mensagem)
        {
            using (frmMensagem frmMensagem = new frmMensagem(mensagem))
            {
                frmMensagem.ShowDialog();
            }
        }

        /// <summary>
        /// Starts the integrator only when no process with its name is running. If the executable
        /// is missing, the splash is closed early so the message box is visible.
        /// </summary>
        public static void VerificarExecucaoIntegrador()
        {
            ExecutarComSplash("Premium disponível, executando integrador...", () => {

                if (Process.GetProcessesByName("G2017PremiumCtrl").Take(1).SingleOrDefault() == null)
                {
                    string localExecutavel = Path.Combine(Application.StartupPath, "Integrador/G2017PremiumCtrl.exe");

                    if (File.Exists(localExecutavel))
                    {
                        AlterarTextoSplash("Verificando expiração...");

                        Process.Start(new ProcessStartInfo() { FileName = localExecutavel });
                    }
                    else
                    {
                        Util.FecharSplash();

                        DialogResult msgExibida = XtraMessageBox.Show("Integrador não localizado. Por favor, instale o premium novamente."
                        , "PDV", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }

            });
        }

        /// <summary>
        /// Appends the text exactly as given, with no newline or timestamp, so callers must add
        /// their own separators.
        /// </summary>
        public static void GerarLogTXT(string msgLog)
        {
            File.AppendAllText(Path.Combine(Application.StartupPath, "PDV_ERRO.LOG"), msgLog);
        }

        /// <summary>
        /// A '%' after the first character makes a percentage of valorTotal. For example, "10%" of
        /// 250 gives 25.00. Any other text is read as a fixed amount. Text that does not parse
        /// counts as 0. Both results are rounded, not truncated, to two places.
        /// </summary>
        public static decimal CalcularValorDesconto(string txtDesconto, decimal valorTotal, int casasDecimais = 2)
        {
            if (string.IsNullOrEmpty(txtDesconto))
                return 0M;

            decimal desconto = 0;

            int posPorcento = txtDesconto.IndexOf('%');

            if (posPorcento > 0)
            {
                var strValorDesconto = txtDesconto.Substring(0, posPorcento);

                decimal.TryParse(strValorDesconto, out desconto);

                return Util.Valor((valorTotal * desconto) / 100, 2, false);
            }

            decimal.TryParse(txtDesconto, out desconto);

            return Util.Valor(desconto, 2, false);
        }

        /// <summary>
        /// Writes only when AppInfo.Debug is set. Each line looks like "[date time] - message", in
        /// the executable's folder. FileShare.ReadWrite lets other handles keep the file open. An
        /// IOException is swallowed, and the file is created if it does not exist.
        /// </summary>
        public static void Debug(string mensagem)
        {
            if (!AppInfo.Debug)
                return;

            string caminhoArquivo = Path.Combine(Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName), "PDV_DEBUG.LOG");

            try
            {
                using (StreamWriter writer = new StreamWriter(new FileStream(caminhoArquivo, FileMode.Append, FileAccess.Write,
                    FileShare.ReadWrite)))
                {
                    writer.WriteLine(string.Format("[{0} {1}] - {2}", DateTime.Now.ToShortDateString(),
                        DateTime.Now.ToShortTimeString(), mensagem));
                }
            }
            catch (IOException)
            {
                if (!File.Exists(caminhoArquivo))
                {
                    File.Create(caminhoArquivo);
                }
            }

        }

        /// <summary>
        /// The abbreviation is uppercased before parsing, so "sp" and "SP" give the same state. A
        /// name that does not parse throws.
        /// </summary>
        public static Estado RetornarEstado(string sigla)
        {
            Estado estado = Estado.AN;

            if (Enum.TryParse(sigla.ToUpper(), out estado))
                return estado;

            throw new Exception("UF não localizada! SAT não será iniciado.");
        }

        /// <summary>
        /// The database part is added only when bancoDados is not empty.
        /// </summary>
        public static string GetConnectionString(string servidor, string bancoDados = "")
        {
            string strConexao = $"Data Source={servidor};UserId=root;Password=SENHA_AQUI";

            if (!string.IsNullOrEmpty(bancoDados))
                strConexao += ";database=pdv";


            return strConexao;
        }

    }
}
