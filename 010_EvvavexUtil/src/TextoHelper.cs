/*
 * Text-cleaning helpers. They cover a substring that tolerates short input, filters that keep
 * letters and/or digits, and accent removal through a table of regex character classes. They also
 * convert between plain text and HTML/XML-escaped text. SubstituiCaracteresHTML chains accent
 * removal, stripping of control and high-range characters, and entity escaping, and can be run
 * recursively over the leaf nodes of an XmlNodeList. SubstituiCaracteresHTMLParaEspeciais goes the
 * other way: it decodes the entities and then strips tags.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Text;
using System.Xml;

namespace Evvavex.Util
{
    public static class TextoHelper
    {
        /// <summary>
        /// Passing length 0 fails the length &gt; 0 test in the overload below, so the rest of the
        /// string from startIndex is returned.
        /// </summary>
        public static string Substring(string texto, int startIndex)
        {
            return Substring(texto, startIndex, 0);
        }

        public static string Substring(string texto, int startIndex, int length)
        {
            texto = ConversorHelper.String(texto);
            // A startIndex equal to the length is not caught here, but Substring(startIndex) then
            // returns an empty string.
            if (startIndex > texto.Length)
                return string.Empty;

            // An oversized length falls back to the tail instead of throwing: "abcdef" with
            // startIndex 4 and length 5 fails 4 + 5 <= 6, so "ef" is returned.
            if (texto.Length > length && startIndex + length <= texto.Length && length > 0)
                return texto.Substring(startIndex, length);
            else
                return texto.Substring(startIndex);
        }

        /// <summary>
        /// Whitespace-only input returns empty even when tirarEspacos is false.
        /// Char.IsLetterOrDigit accepts any Unicode letter or digit, including accented ones.
        /// </summary>
        public static string SomenteLetrasNumeros(string texto, bool tirarEspacos)
        {
            if (string.IsNullOrWhiteSpace(texto))
                return string.Empty;

            var resultado = new StringBuilder(texto.Length);
            foreach (var character in texto)
            {
                // && binds tighter than ||, so a space is kept only when tirarEspacos is false.
                if (Char.IsLetterOrDigit(character) || !tirarEspacos && character == ' ')
                    resultado.Append(character);
            }

            return resultado.ToString();
        }

        public static string SomenteNumeros(string texto)
        {
            if (string.IsNullOrEmpty(texto))
                return string.Empty;

            var resultado = new StringBuilder(texto.Length);
            foreach (var character in texto)
            {
                if (Char.IsDigit(character))
                    resultado.Append(character);
            }
            return resultado.ToString();
        }

        /// <summary>
        /// Each non-letter character is replaced by the whole caracterReplace string, so
        /// SomenteLetras("a1b2", "-") gives "a-b-". With the default empty string, non-letters are
        /// simply dropped.
        /// </summary>
        public static string SomenteLetras(string texto, string caracterReplace = "")
        {
            if (string.IsNullOrEmpty(texto))
                return string.Empty;

            var resultado = new StringBuilder(texto.Length);
            foreach (var character in texto)
            {
                if (Char.IsLetter(character))
                    resultado.Append(character);
                else if (!string.IsNullOrEmpty(caracterReplace))
                    resultado.Append(caracterReplace);
            }
            return resultado.ToString();
        }

        /// <summary>
        /// Rewrites the same StringBuilder instance in place and returns it, so the caller's
        /// builder is changed.
        /// </summary>
        public static StringBuilder RemoveAcentos(StringBuilder stringBuilder)
        {
            var texto = RemoveAcentos(stringBuilder.ToString());
            stringBuilder.Clear();
            stringBuilder.Append(texto);
            return stringBuilder;
        }

        public static string RetirarAcentos(string texto)
        {
            return RemoveAcentos(texto);
        }

        public static string RemoveAcentos(string texto)
        {
            if (string.IsNullOrEmpty(texto))
                return texto;

            // Each key is a regex character class, and every match becomes the value. For example,
            // "ção" becomes "cao", µ becomes "u", and the ordinal marks ª, ° and º become ".". The
            // table and its regexes are rebuilt on every call.
            var acentuados = new Dictionary<string, string>
            {
                { "[ãàâäáå]", "a" },
                { "[ÃÀÂÄÁÅ]", "A" },
                { "[éèêë]", "e" },
                { "[ÉÈÊË]", "E" },
                { "[íìîï]", "i" },
                { "[ÍÌÎÏ]", "I" },
                { "[õòóôö]", "o" },
                { "[ÕÒÓÔÖ]", "O" },
                { "[ùúûüµ]", "u" },
                { "[ÜÚÙÛ]", "U" },
                { "[ýÿ]", "y" },
                { "[Ý]", "Y" },
                { "[æ]", "ae" },
                { "[Æ]", "AE" },
                { "[œ]", "oe" },
                { "[Œ]", "OE" },
                { "[ç]", "c" },
                { "[Ç]", "C" },
                { "[Ð]", "D" },
                { "[ñ]", "n" },
                { "[Ñ]", "N" },
                { "[š]", "s" },
                { "[Š]", "S" },
                { "[ª°º]", "." }
            };

            // &nbsp; is converted before trimming, so spaces from the entity at either end are
            // removed as well.
            texto = texto.Replace("&nbsp;", " ");
            texto = texto.Trim();

            var stringBuilder = new StringBuilder(texto);
            foreach (var entry in acentuados)
            {
                var regex = new Regex(entry.Key);
                stringBuilder = stringBuilder.ReplaceRegex(regex, entry.Value);
            }

            return stringBuilder.ToString().Trim();
        }


        /// <summary>
        /// Round-trips through a string, because Regex cannot operate on a StringBuilder directly.
        /// </summary>
        private static StringBuilder ReplaceRegex(this StringBuilder stringBuilder, Regex regex, string replacement)
        {
            var textoTemp = stringBuilder.ToString();
            string novoTexto = regex.Replace(textoTemp, replacement);
            stringBuilder.Clear().Append(novoTexto);
            return stringBuilder;
        }


        public static string RemoveCaracteresEspeciais(this string texto)
        {
            if (string.IsNullOrEmpty(texto))
            {
                return texto;
            }

            var stringBuilderTags = new StringBuilder();
            // The pattern is an alternation of characters 0–30 and 123–254 joined by '|', placed
            // inside one character class. That range includes Latin-1 accented letters, so when
            // this method is called alone, "ã" becomes a space.
            for (int i = 0; i < 31; i++) // Caracteres CHARS control
            {
                stringBuilderTags.AppendFormat("{0}{1}", stringBuilderTags.Length > 0 ? "|" : "", (char)i);
            }
            for (int i = 123; i < 255; i++)
            {
                stringBuilderTags.AppendFormat("{0}{1}", stringBuilderTags.Length > 0 ? "|" : "", (char)i);
            }

            // The € sign is added separately because its code point lies outside the 0–254 range
            // built above.
            var regexCaracteres = new Regex(string.Format("[{0}|€]", stringBuilderTags.ToString()));
            texto = texto.Replace("&nbsp;", " ");

            var stringBuilder = new StringBuilder(texto);
            // Every matched character becomes one space. Only the ends are trimmed, so inner gaps
            // remain.
            texto = new StringBuilder(regexCaracteres.Replace(stringBuilder.ToString(), @" ")).ToString();
            return texto.Trim();
        }

        public static void SubstituiCaracteresHTML(this XmlNodeList xmlNodeList)
        {
            // Only leaf nodes are rewritten. An element holding text recurses into its text child,
            // so element structure is never replaced through InnerText.
            foreach (XmlNode node in xmlNodeList)
            {
                if (node.ChildNodes.Count > 0)
                {
                    SubstituiCaracteresHTML(node.ChildNodes);
                }
                else
                {
                    if (node.InnerText.ToString() != string.Empty)
                        node.InnerText = SubstituiCaracteresHTML(node.InnerText);
                }
            }
        }

        public static string SubstituiCaracteresHTML(string texto)
        {
            if (string.IsNullOrEmpty(texto))
            {
                return texto;
            }

            // Accents are transliterated before the special-character pass, which would otherwise
            // turn letters such as "é" (code 233) into spaces.
            texto = RemoveAcentos(texto);
            texto = RemoveCaracteresEspeciais(texto);

            // Entries are applied in enumeration order, with "&" first, so "<" becomes "&lt;"
            // rather than "&amp;lt;".
            var acentuados = new Dictionary<string, string>
            {
                { @"&", @"&amp;" },
                { @"<", @"&lt;" },
                { @">", @"&gt;" },
                { "\"", @"&quot;" },
                { @"'", @"&#39;" },
                { @"¹", @"1" },
                { @"²", @"2" },
                { @"³", @"3" },
                { "\n", " " }
            };

            var stringBuilder = new StringBuilder(texto);
            foreach (var entry in acentuados)
            {
                stringBuilder = stringBuilder.Replace(entry.Key, entry.Value);
            }

            return stringBuilder.ToString().Trim();
        }

        public static string SubstituiCaracteresHTMLParaEspeciais(string texto)
        {
            if (string.IsNullOrEmpty(texto))
                return texto;

            // "&amp;" and any bare "&" decode to "e", so "A &amp; B" becomes "A e B".
            texto = RemoveCaracteresEspeciais(texto);
            var acentuados = new Dictionary<string, string>
            {
                { @"&lt;", @"<" },
                { @"&gt;", @">" },
                { @"&quot;", "\"" },
                { @"&#39;", @"'" },
                { @"&amp;", @"e" },
                { @"&", @"e" }
            };

            var stringBuilder = new StringBuilder(texto);
            foreach (var entry in acentuados)
            {
                stringBuilder = stringBuilder.Replace(entry.Key, entry.Value);
            }

            // Tags are stripped after decoding, so text decoded from &lt;...&gt; is removed as a
            // tag too. Any '<' left over becomes a space.
            return RetirarTagHtml(stringBuilder.ToString().Trim()).Replace("<", " ");
        }

        /// <summary>
        /// Each tag becomes a space instead of being removed, so "a&lt;b&gt;c&lt;/b&gt;" gives "a c
        /// " and words on either side of a tag stay apart.
        /// </summary>
        public static string RetirarTagHtml(this string texto)
        {
            return Regex.Replace(texto, @"<[^>]*>", " ");
        }
    }
}
