/*
 * Conversion helpers for values read from database rows, which treat DBNull as 0 or false. Text
 * helpers strip accents and a fixed set of punctuation.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Text;

namespace PDV
{
    public static class Extensoes
    {
        public static int ToInt(this object obj)
        {
            // Any other value goes through Convert, so null also yields 0 while a non-numeric
            // string throws.
            if (obj is DBNull)
                return 0;
            else
                return Convert.ToInt32(obj);
        }

        public static decimal ToDecimal(this object obj)
        {
            if (obj is DBNull)
                return 0;
            else
                return Convert.ToDecimal(obj);
        }

        public static bool ToBool(this object obj)
        {
            if (obj is DBNull)
                return false;

            // Only "1" or "true", in any letter case, count as true; "yes" or padded text give
            // false, and a null obj throws here.
            switch (obj.ToString().ToLower())
            {
                case "1":
                case "true":
                    return true;
                default:
                    return false;
            }

        }

        public static string RemoverAcentuacao(this String texto)
        {
            // FormD splits "ação" into a, c, combining cedilla, a, combining tilde, o; dropping
            // the NonSpacingMark characters leaves "acao".
            var normalizedString = texto.Normalize(NormalizationForm.FormD);

            var sb = new StringBuilder();
            for (var i = 0; i < normalizedString.Length; i++)
            {
                var c = normalizedString[i];
                if (CharUnicodeInfo.GetUnicodeCategory(c) != UnicodeCategory.NonSpacingMark)
                    sb.Append(normalizedString[i]);
            }

            return sb.ToString().Trim();
        }

        public static string RemoverPontuacao(this string texto)
        {
            // Removes only '.', '-' and '/', so "12.345-6/7" becomes "1234567" while spaces stay.
            return texto.Replace(".", "").Replace("-", "").Replace("/", "");

        }
    }
}
