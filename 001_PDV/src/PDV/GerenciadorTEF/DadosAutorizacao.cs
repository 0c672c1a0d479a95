namespace PDV.GerenciadorTEF
{
    /// <summary>
    /// Objeto que representa os dados da autorização do TEF
    /// </summary>
    public class DadosAutorizacao
    {
        /// <summary>
        /// Fields start as null or false. Nothing here requires NSU or CodigoAutorizacao to be set
        /// when Autorizado is true, so readers must check for null.
        /// </summary>
        private bool _autorizado;
        private string _NSU;
        private string _codigoAutorizacao;
        private string _rede;
        private string _administradora;
        private string _tipoOperacao;

        /// <summary>
        /// True caso a transação tenha sido aprovada
        /// </summary>
        public bool Autorizado
        {
            get { return _autorizado; }
            set { _autorizado = value; }
        }

        /// <summary>
        /// Número NSU da transação
        /// </summary>
        public string NSU
        {
            get { return _NSU; }
            set { _NSU = value; }
        }

        /// <summary>
        /// Código de autorização da transação
        /// </summary>
        public string CodigoAutorizacao
        {
            get { return _codigoAutorizacao; }
            set { _codigoAutorizacao = value; }
        }

        /// <summary>
        /// Rede utilizada na transação
        /// </summary>
        public string Rede
        {
            get { return _rede; }
            set { _rede = value; }
        }

        /// <summary>
        /// Card administrator name as reported with the authorization. It is stored as given, with
        /// no validation.
        /// </summary>
        public string Administradora
        {
            get { return _administradora; }
            set { _administradora = value; }
        }

        /// <summary>
        /// Tipo da operação
        /// </summary>
        public string TipoOperacao
        {
            get { return _tipoOperacao; }
            set { _tipoOperacao = value; }
        }
    }
}
