// Stand-in for the DFe part of the NFe/DFe library: states, flags, certificate settings and XML helpers.
using System;
using System.Security.Cryptography.X509Certificates;

namespace DFe.Classes.Entidades
{
    /// <summary>Unidades da federação; o valor é o código IBGE usado em cUF e na chave de acesso.</summary>
    public enum Estado
    {
        RO = 11, AC = 12, AM = 13, RR = 14, PA = 15, AP = 16, TO = 17,
        MA = 21, PI = 22, CE = 23, RN = 24, PB = 25, PE = 26, AL = 27, SE = 28, BA = 29,
        MG = 31, ES = 32, RJ = 33, SP = 35,
        PR = 41, SC = 42, RS = 43,
        MS = 50, MT = 51, GO = 52, DF = 53,
        AN = 91, EX = 99
    }
}

namespace DFe.Classes.Flags
{
    public enum ModeloDocumento
    {
        NFe = 55,
        NFCe = 65
    }

    /// <summary>Ambiente (tpAmb). Os nomes antigos (ta*) têm os mesmos valores.</summary>
    public enum TipoAmbiente
    {
        Producao = 1,
        Homologacao = 2,
        taProducao = 1,
        taHomologacao = 2
    }
}

namespace DFe.Utils
{
    public enum TipoCertificado
    {
        A1Repositorio = 0
    }

    public class ConfiguracaoCertificado
    {
        public TipoCertificado TipoCertificado { get; set; }
        public string Serial { get; set; }

        /// <summary>Procura o certificado pelo número de série no repositório "My" do usuário; precisa da chave privada.</summary>
        internal X509Certificate2 ObterCertificado()
        {
            if (string.IsNullOrEmpty(Serial))
                throw new InvalidOperationException("Número de série do certificado digital não informado.");

            var store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            store.Open(OpenFlags.ReadOnly);
            try
            {
                foreach (var cert in store.Certificates)
                    if (string.Equals(cert.SerialNumber, Serial.Replace(" ", ""), StringComparison.OrdinalIgnoreCase) && cert.HasPrivateKey)
                        return cert;
            }
            finally
            {
                store.Close();
            }
            throw new InvalidOperationException("Certificado digital com chave privada não encontrado: " + Serial);
        }
    }

    public static class FuncoesXml
    {
        public static string ClasseParaXmlString<T>(T objeto)
        {
            switch (objeto)
            {
                case global::NFe.Classes.nfeProc proc: return global::NFe.Utils.XmlNFe.Texto(global::NFe.Utils.XmlNFe.NfeProc(proc));
                case global::NFe.Classes.NFe nfe: return global::NFe.Utils.XmlNFe.Texto(global::NFe.Utils.XmlNFe.NFe(nfe, true));
            }
            var serializer = new System.Xml.Serialization.XmlSerializer(typeof(T));
            using (var sw = new System.IO.StringWriter())
            {
                serializer.Serialize(sw, objeto);
                return sw.ToString();
            }
        }
    }
}
