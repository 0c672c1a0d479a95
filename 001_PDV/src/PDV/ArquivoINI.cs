/*
 * Reads and writes values in one INI file through the Win32 profile-string functions. The file
 * path is fixed at construction and reused by every read and write call.
 */
using System.Runtime.InteropServices;
using System.Text;

namespace PDV
{
    public class ArquivoINI
    {
        public string path;
        [DllImport("kernel32")]
        private static extern long WritePrivateProfileString(string section, string key, string val, string filePath);

        [DllImport("kernel32")]
        private static extern int GetPrivateProfileString(string section, string key, string def, StringBuilder retVal, int size, string filePath);

        public ArquivoINI(string arquivo)
        {
            path = arquivo;
        }

        public void Gravar(string Secao, string Chave, string Valor)
        {
            WritePrivateProfileString(Secao, Chave, Valor, this.path);
        }

        public string Ler(string Secao, string Chave)
        {
            StringBuilder temp = new StringBuilder(255);
            // A missing section or key yields the empty default, and longer values are cut to fit
            // the 255-character buffer.
            int i = GetPrivateProfileString(Secao, Chave, "", temp, 255, this.path);
            return temp.ToString();
        }
    }
}
