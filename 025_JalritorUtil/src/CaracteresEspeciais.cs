/*
 * Folds accented Latin letters in text to plain ASCII, turns superscript digits into ordinary
 * digits, and replaces control characters and most codes from 123 to 255 with spaces. The
 * constructor builds one single-character-class Regex per target. The string overload applies them
 * in a fixed sequence and escapes XML-sensitive characters along the way. The XmlNodeList overload
 * walks the tree recursively, cleans each leaf's text with the string overload and HTML-decodes
 * the result, so the escaped entities turn back into plain characters before they are written into
 * the node.
 */
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;

namespace Jalritor.Util
{
    /// <summary>
    /// Classe que implementa o refere a regras para changuers documentos XML 
    /// </summary>
    public class CaracteresEspeciais
    {
        #region Declaração regras Regulares
        /// <summary>
        /// Each field holds a character class for one step of the string overload. All of them are
        /// set once by CarregaRegras, which the constructor calls, so every instance is ready
        /// before any cleaning call.
        /// </summary>
        private Regex regAmin;
        private Regex regAmai;
        private Regex regEmin;
        private Regex regEmai;
        private Regex regImin;
        private Regex regImai;
        private Regex regOmin;
        private Regex regOmai;
        private Regex regUmin;
        private Regex regUmai;
        private Regex regYmin;
        private Regex regYmai;
        private Regex regAEmin;
        private Regex regAEmai;
        private Regex regOEmin;
        private Regex regOEmai;
        private Regex regCmin;
        private Regex regCmai;
        private Regex regDmai;
        private Regex regNmin;
        private Regex regNmai;
        private Regex regSmin;
        private Regex regSmai;
        private Regex regEcomercia;
        private Regex regMenor;
        private Regex regMaior;
        private Regex regAspaDupla;
        private Regex regAspaSimpres;
        private Regex regPrimeiro;
        private Regex regSegudno;
        private Regex regTerceiro;
        private Regex regOutros;
        #endregion

        /// <summary>
        /// Construtor da classe
        /// </summary>
        public CaracteresEspeciais() { CarregaRegras(); }

        /// <summary>
        /// Metodo implementa as regras regulares de troca de caracteres 
        /// </summary>
        private void CarregaRegras()
        {
            regAmin = new Regex((@"[ãàâäáå]"));
            regAmai = new Regex((@"[ÃÀÂÄÁÅ]"));
            regEmin = new Regex((@"[éèêë]"));
            regEmai = new Regex((@"[ÉÈÊË]"));
            regImin = new Regex((@"[íìîï]"));
            regImai = new Regex((@"[ÍÌÎÏ]"));
            regOmin = new Regex((@"[õòóôö]"));
            regOmai = new Regex((@"[ÕÓÒÔÖ]"));
            regUmin = new Regex((@"[ùúûüµ]"));
            regUmai = new Regex((@"[ÜÚÙÛ]"));
            regYmin = new Regex((@"[ýÿ]"));
            regYmai = new Regex((@"[Ý]"));
            regAEmin = new Regex((@"[æ]"));
            regAEmai = new Regex((@"[Æ]"));
            // œ, Œ, š and Š lie above code 255, outside the range regOutros covers, so without
            // these rules they would pass through unchanged.
            regOEmin = new Regex((@"[œ]"));
            regOEmai = new Regex((@"[Œ]"));
            regCmin = new Regex((@"[ç]"));
            regCmai = new Regex((@"[Ç]"));
            regDmai = new Regex((@"[Ð]"));
            regNmin = new Regex((@"[ñ]"));
            regNmai = new Regex((@"[Ñ]"));
            regSmin = new Regex((@"[š]"));
            regSmai = new Regex((@"[Š]"));
            regEcomercia = new Regex((@"[&]"));
            regMenor = new Regex((@"[<]"));
            regMaior = new Regex((@"[>]"));
            regAspaDupla = new Regex((@"[""]"));
            regAspaSimpres = new Regex((@"[']"));
            regPrimeiro = new Regex((@"[¹]"));
            regSegudno = new Regex((@"[²]"));
            regTerceiro = new Regex((@"[³]"));
            StringBuilder retorno = new StringBuilder();
            // Lists characters 0 to 31 separated by '|'. Inside the square brackets of the final
            // pattern '|' is a literal, so the separators only add the pipe, which the second loop
            // already includes as code 124.
            for (int i = 0; i <= 31; i++) { retorno.AppendFormat("{0}{1}", retorno.Length > 0 ? "|" : "", (char)i); }
            // Codes 123 to 255 cover '{', '|', '}', '~', DEL, the C1 controls and the whole
            // Latin-1 upper half, including the accented letters that the earlier rules target.
            for (int i = 123; i <= 255; i++) { retorno.AppendFormat("{0}{1}", retorno.Length > 0 ? "|" : "", (char)i); }
            // The class also includes '€', which sits outside 0–255.
            regOutros = new Regex((string.Format(@"[{0}|€]", retorno.ToString())));
        }

        /// <summary>
        /// Only ChildNodes are walked, so attribute values are left as they are. Leaves whose text
        /// is empty are skipped.
        /// </summary>
        public void RemoverCaracteresEspeciais(XmlNodeList xmlNodeList)
        {
            foreach (XmlNode node in xmlNodeList)
            {
                if (node.ChildNodes.Count > 0)
                {
                    RemoverCaracteresEspeciais(node.ChildNodes);
                }
                else
                {
                    // Leaf text is cleaned and then decoded. For "Ação & <b>", the string overload
                    // yields "Acao &amp; &lt;b&gt;", and HtmlDecode turns that back into "Acao &
                    // <b>", so the node holds plain characters.
                    if (node.InnerText.ToString() != string.Empty)
                        node.InnerText = WebUtility.HtmlDecode(RemoverCaracteresEspeciais(node.InnerText));
                }

            }

        }

        /// <summary>
        /// Metodo modificar um conteudo removendo qualquer caracter especifico... 
        /// </summary>
        public string RemoverCaracteresEspeciais(string texto)
        {
            // This must run before '&' is escaped, or "&nbsp;" would become "&amp;nbsp;" and never
            // match here.
            texto = texto.Replace("&nbsp;", " ");
            texto = texto.Trim();
            // Each step rebuilds the StringBuilder from the previous step's output string, so
            // every rule sees what the rules before it produced.
            StringBuilder trocador = new StringBuilder(texto);
            // Worked example: for "Maçã", this rule gives "Maça" and the ç rule below gives
            // "Maca".
            trocador = new StringBuilder(regAmin.Replace(trocador.ToString(), "a"));
            trocador = new StringBuilder(regAmai.Replace(trocador.ToString(), "A"));
            trocador = new StringBuilder(regEmin.Replace(trocador.ToString(), "e"));
            trocador = new StringBuilder(regEmai.Replace(trocador.ToString(), "E"));
            trocador = new StringBuilder(regImin.Replace(trocador.ToString(), "i"));
            trocador = new StringBuilder(regImai.Replace(trocador.ToString(), "I"));
            trocador = new StringBuilder(regOmin.Replace(trocador.ToString(), "o"));
            trocador = new StringBuilder(regOmai.Replace(trocador.ToString(), "O"));
            trocador = new StringBuilder(regUmin.Replace(trocador.ToString(), "u"));
            trocador = new StringBuilder(regUmai.Replace(trocador.ToString(), "U"));
            trocador = new StringBuilder(regYmin.Replace(trocador.ToString(), "y"));
            trocador = new StringBuilder(regYmai.Replace(trocador.ToString(), "Y"));
            trocador = new StringBuilder(regAEmin.Replace(trocador.ToString(), "ae"));
            trocador = new StringBuilder(regAEmai.Replace(trocador.ToString(), "AE"));
            trocador = new StringBuilder(regOEmin.Replace(trocador.ToString(), "oe"));
            trocador = new StringBuilder(regOEmai.Replace(trocador.ToString(), "OE"));
            trocador = new StringBuilder(regCmin.Replace(trocador.ToString(), "c"));
            trocador = new StringBuilder(regCmai.Replace(trocador.ToString(), "C"));
            trocador = new StringBuilder(regDmai.Replace(trocador.ToString(), "D"));
            trocador = new StringBuilder(regNmin.Replace(trocador.ToString(), "n"));
            trocador = new StringBuilder(regNmai.Replace(trocador.ToString(), "N"));
            trocador = new StringBuilder(regSmin.Replace(trocador.ToString(), "s"));
            trocador = new StringBuilder(regSmai.Replace(trocador.ToString(), "S"));
            // '&' has to be escaped before the other entities are written. Otherwise the '&' in
            // "&lt;", "&quot;" and the rest would be escaped again. For example, "<" becomes
            // "&lt;", not "&amp;lt;".
            trocador = new StringBuilder(regEcomercia.Replace(trocador.ToString(), "&amp;"));
            trocador = new StringBuilder(regMenor.Replace(trocador.ToString(), "&lt;"));
            trocador = new StringBuilder(regMaior.Replace(trocador.ToString(), "&gt;"));
            trocador = new StringBuilder(regAspaDupla.Replace(trocador.ToString(), "&quot;"));
            trocador = new StringBuilder(regAspaSimpres.Replace(trocador.ToString(), "&#39;"));
            // Superscripts are mapped here, before regOutros, because their codes (185, 178, 179)
            // fall inside 123–255 and would otherwise become spaces. For example, "m²" ends as
            // "m2".
            trocador = new StringBuilder(regPrimeiro.Replace(trocador.ToString(), "1"));
            trocador = new StringBuilder(regSegudno.Replace(trocador.ToString(), "2"));
            trocador = new StringBuilder(regTerceiro.Replace(trocador.ToString(), "3"));
            // Runs last, so it only sees what the earlier rules left. Accented letters have
            // already become ASCII, and the entities written above use only characters below 123,
            // so they survive. Tabs, line breaks, braces and '~' turn into spaces here.
            trocador = new StringBuilder(regOutros.Replace(trocador.ToString(), " "));
            // The final Trim drops spaces this last step created at either end. For example,
            // "~abc" followed by a line break ends as "abc".
            return trocador.ToString().Trim();
        }
    }

}
