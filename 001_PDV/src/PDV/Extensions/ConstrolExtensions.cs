/*
 * Helpers for form input: one maps zero or negative decimals to null, and the other sets up a
 * DevExpress text editor's mask from a TipoMascara value. AplicarMascara starts from a simple mask
 * with an empty pattern and lets the switch overwrite the type, pattern and flags. It then writes
 * all of them onto the editor's Mask settings and returns the same editor, so calls can be
 * chained.
 */
using DevExpress.XtraEditors.Mask;
using DevExpress.XtraEditors.Repository;
using PDV.Enums;
using System.Globalization;

namespace PDV.Extensions
{
    public static class ConstrolExtensions
    {
        /// <summary>
        /// Both 0m and -1.5m become null, while 0.01m is returned unchanged.
        /// </summary>
        public static decimal? DecimalOuNulo(this decimal obj)
        {
            if (obj <= 0m)
            {
                return null;
            }

            return obj;
        }

        /// <summary>
        /// casasDecimais matters only for Valor; Nenhum matches no case and keeps the simple empty
        /// mask.
        /// </summary>
        public static RepositoryItemTextEdit AplicarMascara(this RepositoryItemTextEdit textEdit, TipoMascara tipoMascara, decimal casasDecimais = 2)
        {
            MaskType maskType = MaskType.Simple;
            string editMask = string.Empty;
            bool ignoreMaskBlank = false;
            bool saveLiteral = true;

            switch (tipoMascara)
            {
                case TipoMascara.CEP:
                    editMask = "#####-###";
                    // CEP, CNPJ and CPF save only the typed characters, without the literals, and
                    // accept a blank field.
                    saveLiteral = false;
                    ignoreMaskBlank = true;
                    break;

                case TipoMascara.CNPJ:
                    editMask = "##\\.###\\.###/####-##";
                    saveLiteral = false;
                    ignoreMaskBlank = true;
                    break;

                case TipoMascara.CPF:
                    editMask = "###\\.###\\.###-##";
                    saveLiteral = false;
                    ignoreMaskBlank = true;
                    break;

                case TipoMascara.Telefone:
                    // Telefone and Celular keep the defaults, so literals are saved and a blank
                    // value is not ignored.
                    editMask = "(99) ####-####";
                    break;

                case TipoMascara.Celular:
                    editMask = "(99) 9####-####";
                    break;

                case TipoMascara.ChaveAcesso:
                    saveLiteral = false;
                    editMask = @"9999 9999 9999 9999 9999 9999 9999 9999 9999 9999 9999";
                    ignoreMaskBlank = true;
                    break;

                case TipoMascara.CEST:
                    saveLiteral = false;
                    editMask = @"999\.999\.99";
                    ignoreMaskBlank = true;
                    break;

                case TipoMascara.NCM:
                    saveLiteral = false;
                    editMask = @"9\.999\.999\.9999\.99";
                    ignoreMaskBlank = true;
                    break;

                case TipoMascara.Valor:
                    maskType = MaskType.Numeric;
                    // With the default casasDecimais of 2 the format is n2, and it uses the
                    // separators of the culture set below.
                    editMask = $"n{casasDecimais}";
                    break;

                case TipoMascara.Placa:
                    maskType = MaskType.RegEx;
                    // Accepts three letters, a dash, a digit, a letter or digit, then two digits,
                    // so ABC-1234 and ABC-1D23 both match.
                    editMask = @"[A-Za-z]{3}\-\d[A-Za-z0-9]\d{2}";
                    break;

                case TipoMascara.RNTRC:
                    maskType = MaskType.RegEx;
                    editMask = @"\d{8}";
                    ignoreMaskBlank = true;
                    break;

                case TipoMascara.Hora:
                    maskType = MaskType.RegEx;
                    // Allows hours 00 to 23 and minutes 00 to 59; 24:00 fails because a leading 2
                    // allows only 0 to 3 after it.
                    editMask = @"([01]\d|2[0-3]):[0-5]\d";
                    ignoreMaskBlank = true;
                    break;

                case TipoMascara.SomenteNumero:
                    maskType = MaskType.RegEx;
                    editMask = "[0-9]*";
                    ignoreMaskBlank = true;
                    break;

                case TipoMascara.CNPJCPF:
                    maskType = MaskType.RegEx;
                    // Accepts either the CNPJ layout 00.000.000/0000-00 or the CPF layout
                    // 000.000.000-00, and the literals stay in the saved value.
                    editMask = @"\d{2}\.\d{3}\.\d{3}/\d{4}-\d{2}|\d{3}\.\d{3}\.\d{3}-\d{2}";
                    ignoreMaskBlank = true;
                    break;
            }

            textEdit.Mask.Culture = CultureInfo.CurrentCulture;
            textEdit.Mask.MaskType = maskType;
            textEdit.Mask.EditMask = editMask;
            textEdit.Mask.SaveLiteral = saveLiteral;
            textEdit.Mask.UseMaskAsDisplayFormat = true;
            textEdit.Mask.IgnoreMaskBlank = ignoreMaskBlank;

            return textEdit;
        }
    }
}
