/*
 * Persists and reloads the scale settings in the configuration object returned by
 * Util.GetArquivoConfig, one entry per property under the Balanca group name. Values are written
 * either from the global AppInfo.Configuracao or from an instance, and GetDadosBalanca rebuilds an
 * instance from the stored text. Keys come from nameof, so renaming a property changes its key,
 * and values stored under the old name stop being read.
 */
namespace PDV.Modelos;

public class Balanca {
    #region Properties

    public string Biblioteca { get; set; }
    public string Modelo { get; set; }
    public string Porta { get; set; }
    public bool CapturaAuto { get; set; }
    public string OrigemCodigo { get; set; }
    public int Prefixo { get; set; }
    public int TamanhoCodigo { get; set; }
    public int Timeout { get; set; }
    public string TipoCaptura { get; set; }
    public int Velocidade { get; set; }

    #endregion Properties

    #region Methods

    /// <summary>
    /// Copies the scale fields of AppInfo.Configuracao into the file. It does nothing when there is
    /// no file or when BalancaModelo is null or empty, so a configuration without a model leaves
    /// previously stored values untouched.
    /// </summary>
    public static void GravarDadosConfiguracao() {
        var arquivo = Util.GetArquivoConfig();
        if (arquivo != null) {
            if (string.IsNullOrEmpty(AppInfo.Configuracao.BalancaModelo)) return;

            arquivo.Gravar(nameof(Balanca), nameof(Biblioteca), AppInfo.Configuracao.BalancaBiblioteca);
            arquivo.Gravar(nameof(Balanca), nameof(Modelo), AppInfo.Configuracao.BalancaModelo);
            arquivo.Gravar(nameof(Balanca), nameof(Porta), AppInfo.Configuracao.BalancaPorta);
            // Bool and int values are stored as their ToString text, for example true becomes
            // "True" and a speed of 9600 becomes "9600". GetDadosBalanca converts that text back.
            arquivo.Gravar(nameof(Balanca), nameof(CapturaAuto), AppInfo.Configuracao.BalancaCapturaAuto.ToString());
            arquivo.Gravar(nameof(Balanca), nameof(OrigemCodigo), AppInfo.Configuracao.BalancaOrigemCodigo);
            arquivo.Gravar(nameof(Balanca), nameof(Prefixo), AppInfo.Configuracao.BalancaPrefixo.ToString());
            arquivo.Gravar(nameof(Balanca), nameof(TamanhoCodigo), AppInfo.Configuracao.BalancaTamanhoCodigo.ToString());
            arquivo.Gravar(nameof(Balanca), nameof(Timeout), AppInfo.Configuracao.BalancaTimeout.ToString());
            arquivo.Gravar(nameof(Balanca), nameof(TipoCaptura), AppInfo.Configuracao.BalancaTipoCaptura);
            arquivo.Gravar(nameof(Balanca), nameof(Velocidade), AppInfo.Configuracao.BalancaVelocidade.ToString());
        }
    }

    /// <summary>
    /// Writes this instance's values under the same keys as GravarDadosConfiguracao, but without
    /// the empty-model check. Null or empty strings are passed to Gravar as they are.
    /// </summary>
    public void Gravar() {
        var arquivo = Util.GetArquivoConfig();

        if (arquivo == null) return;

        arquivo.Gravar(nameof(Balanca), nameof(Biblioteca), Biblioteca);
        arquivo.Gravar(nameof(Balanca), nameof(Modelo), Modelo);
        arquivo.Gravar(nameof(Balanca), nameof(Porta), Porta);
        arquivo.Gravar(nameof(Balanca), nameof(CapturaAuto), CapturaAuto.ToString());
        arquivo.Gravar(nameof(Balanca), nameof(OrigemCodigo), OrigemCodigo);
        arquivo.Gravar(nameof(Balanca), nameof(Prefixo), Prefixo.ToString());
        arquivo.Gravar(nameof(Balanca), nameof(TamanhoCodigo), TamanhoCodigo.ToString());
        arquivo.Gravar(nameof(Balanca), nameof(Timeout), Timeout.ToString());
        arquivo.Gravar(nameof(Balanca), nameof(TipoCaptura), TipoCaptura);
        arquivo.Gravar(nameof(Balanca), nameof(Velocidade), Velocidade.ToString());
    }

    /// <summary>
    /// Rebuilds a Balanca from the stored text. It returns null only when there is no configuration
    /// file; otherwise it returns an instance even if no key was ever written.
    /// </summary>
    public static Balanca GetDadosBalanca() {
        var arquivo = Util.GetArquivoConfig();

        if (arquivo != null) {
            var biblioteca = arquivo.Ler(nameof(Balanca), nameof(Biblioteca));
            var modelo = arquivo.Ler(nameof(Balanca), nameof(Modelo));
            var porta = arquivo.Ler(nameof(Balanca), nameof(Porta));
            var capturaAuto = arquivo.Ler(nameof(Balanca), nameof(CapturaAuto));
            var origemCodigo = arquivo.Ler(nameof(Balanca), nameof(OrigemCodigo));
            var prefixo = arquivo.Ler(nameof(Balanca), nameof(Prefixo));
            var tamanhoCodigo = arquivo.Ler(nameof(Balanca), nameof(TamanhoCodigo));
            var timeout = arquivo.Ler(nameof(Balanca), nameof(Timeout));
            var tipoCaptura = arquivo.Ler(nameof(Balanca), nameof(TipoCaptura));
            var velocidade = arquivo.Ler(nameof(Balanca), nameof(Velocidade));

            // Missing or empty entries fall back to defaults instead of being converted:
            // CapturaAuto becomes false, and Prefixo, TamanhoCodigo, Timeout and Velocidade become
            // 0. The string properties keep whatever Ler returned.
            var balanca = new Balanca {
                Biblioteca = biblioteca,
                Modelo = modelo,
                Porta = porta,
                CapturaAuto = string.IsNullOrEmpty(capturaAuto) ? false : capturaAuto.ToBool(),
                OrigemCodigo = origemCodigo,
                Prefixo = !string.IsNullOrEmpty(prefixo) ? prefixo.ToInt() : 0,
                TamanhoCodigo = !string.IsNullOrEmpty(tamanhoCodigo) ? tamanhoCodigo.ToInt() : 0,
                Timeout = !string.IsNullOrEmpty(timeout) ? timeout.ToInt() : 0,
                TipoCaptura = tipoCaptura,
                Velocidade = !string.IsNullOrEmpty(velocidade) ? velocidade.ToInt() : 0
            };

            return balanca;
        }

        return null;
    }
    #endregion Methods
}
