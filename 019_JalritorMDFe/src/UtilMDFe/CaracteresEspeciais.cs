using System;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;

namespace Jalritor.MDF_e.UtilMDFe
{
    /// <summary>
    /// Rewrites text for MDF-e XML. Accented letters become plain ASCII, XML markup characters
    /// become entities, and control or other high characters become spaces.
    /// </summary>
    public class CaracteresEspeciais
    {
        /// <summary>
        /// a minusculo com acento
        /// </summary>
        private Regex regAmin;

        /// <summary>
        /// A maiusculo com acento
        /// </summary>
        private Regex regAmai;

        /// <summary>
        /// e minusculo com acento
        /// </summary>
        private Regex regEmin;

        /// <summary>
        /// E mauisculo com acento
        /// </summary>
        private Regex regEmai;

        /// <summary>
        /// i minusculo com acento
        /// </summary>
        private Regex regImin;

        /// <summary>
        /// I maiusculo com acento
        /// </summary>
        private Regex regImai;

        /// <summary>
        /// o minusculo com acento
        /// </summary>
        private Regex regOmin;

        /// <summary>
        /// O maiusculo com acento
        /// </summary>
        private Regex regOmai;

        /// <summary>
        /// u minusculo com acento
        /// </summary>
        private Regex regUmin;

        /// <summary>
        /// U maiusculo com acento.
        /// </summary>
        private Regex regUmai;

        /// <summary>
        /// y minusculo com acento
        /// </summary>
        private Regex regYmin;

        /// <summary>
        /// Y maiusculo com acento
        /// </summary>
        private Regex regYmai;

        /// <summary>
        /// AE mensculo
        /// </summary>
        private Regex regAEmin;

        /// <summary>
        /// AE majusculo
        /// </summary>
        private Regex regAEmai;

        /// <summary>
        /// OE miniusculo
        /// </summary>
        private Regex regOEmin;

        /// <summary>
        /// OE Majusculo
        /// </summary>
        private Regex regOEmai;

        /// <summary>
        /// c minusculo com cedilha
        /// </summary>
        private Regex regCmin;

        /// <summary>
        /// C maiusculo com cedilha
        /// </summary>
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

        /// <summary>
        /// Regra para o caractere especial de 1 elevado
        /// </summary>
        private Regex regPrimeiro;

        /// <summary>
        /// Regra para o caractere especial de 2 elevado
        /// </summary>
        private Regex regSegudno;

        /// <summary>
        /// Regra para o caractere especial de 3 elevado
        /// </summary>
        private Regex regTerceiro;

        /// <summary>
        /// Caracteres de controle, valores de 0 a 31, 
        /// e os caracteres de 123 a 255
        /// </summary>
        private Regex regOutros;

        public CaracteresEspeciais()
        {
            CarregaRegras();
        }

        /// <summary>
        /// The character classes are built once per instance, so reuse one instance across many
        /// nodes rather than creating one per string.
        /// </summary>
        private void CarregaRegras()
        {
            regAmin = new Regex(@"[ã|à|â|ä|á|å]");
            regAmai = new Regex(@"[Ã|À|Â|Ä|Á|Å]");
            regEmin = new Regex(@"[é|è|ê|ë]");
            regEmai = new Regex(@"[É|È|Ê|Ë]");
            regImin = new Regex(@"[í|ì|î|ï]");
            regImai = new Regex(@"[Í|Ì|Î|Ï]");
            regOmin = new Regex(@"[õ|ò|ó|ô|ö]");
            regOmai = new Regex(@"[Õ|Ó|Ò|Ô|Ö]");
            regUmin = new Regex(@"[ù|ú|û|ü|µ]");
            regUmai = new Regex(@"[Ü|Ú|Ù|Û]");
            regYmin = new Regex(@"[ý|ÿ]");
            regYmai = new Regex(@"[Ý]");
            regAEmin = new Regex(@"[æ]");
            regAEmai = new Regex(@"[Æ]");
            regOEmin = new Regex(@"[œ]");
            regOEmai = new Regex(@"[Œ]");
            regCmin = new Regex(@"[ç]");
            regCmai = new Regex(@"[Ç]");
            regDmai = new Regex(@"[Ð]");
            regNmin = new Regex(@"[ñ]");
            regNmai = new Regex(@"[Ñ]");
            regSmin = new Regex(@"[š]");
            regSmai = new Regex(@"[Š]");
            regEcomercia = new Regex(@"[&]");
            regMenor = new Regex(@"[<]");
            regMaior = new Regex(@"[>]");
            regAspaDupla = new Regex("[\"]");
            regAspaSimpres = new Regex(@"[']");
            regPrimeiro = new Regex(@"[¹]");
            regSegudno  = new Regex(@"[²]");
            regTerceiro = new Regex(@"[³]");

            StringBuilder str = new StringBuilder();

            // Control characters 0 to 31 are joined with '|' into one character class.
            for (int x = 0; x <= 31; x++)
            {
                str.AppendFormat("{0}{1}", str.Length > 0 ? "|" : "", (char)x);
            }

            // The range 123 to 255 also covers the accented letters handled above. This is why
            // regOutros must run last; otherwise those letters would turn into spaces instead of
            // their plain forms.
            for (int x = 123; x <= 255; x++)
            {
                str.AppendFormat("{0}{1}", str.Length > 0 ? "|" : "", (char)x);
            }

            regOutros = new Regex(string.Format("[{0}|€]", str.ToString()));
        }

        /// <summary>
        /// Walks down to nodes without children and cleans only those. Element nodes are never
        /// rewritten directly.
        /// </summary>
        public void RemoverCaracteresEspeciais(XmlNodeList xmlNodeList)
        {
            foreach(XmlNode item in xmlNodeList)
            {
                if (item.ChildNodes.Count > 0)
                {
                    RemoverCaracteresEspeciais(item.ChildNodes);
                }
                else
                {
                    // The QR code content is kept as is, since characters such as '&' in it would
                    // otherwise be rewritten.
                    if (item.ParentNode.Name != "qrCodMDFe")
                    {
                        item.InnerText = WebUtility.HtmlDecode(RemoverCaracteresEspeciais(item.InnerText));
                    }
                }
            }
        }

        public string RemoverCaracteresEspeciais(string texto)
        {
            // "&nbsp;" is turned into a space before '&' is escaped below. Otherwise it would
            // become "&amp;nbsp;".
            texto = texto.Replace("&nbsp;", " ");
            texto = texto.Trim();

            StringBuilder valor = new StringBuilder(texto);

            valor = new StringBuilder(regAmin.Replace(valor.ToString(), "a"));
            valor = new StringBuilder(regAmai.Replace(valor.ToString(), "A"));
            valor = new StringBuilder(regEmin.Replace(valor.ToString(), "e"));
            valor = new StringBuilder(regEmai.Replace(valor.ToString(), "E"));
            valor = new StringBuilder(regImin.Replace(valor.ToString(), "i"));
            valor = new StringBuilder(regImai.Replace(valor.ToString(), "I"));
            valor = new StringBuilder(regOmin.Replace(valor.ToString(), "o"));
            valor = new StringBuilder(regOmai.Replace(valor.ToString(), "O"));
            valor = new StringBuilder(regUmin.Replace(valor.ToString(), "u"));
            valor = new StringBuilder(regUmai.Replace(valor.ToString(), "U"));
            valor = new StringBuilder(regYmin.Replace(valor.ToString(), "y"));
            valor = new StringBuilder(regYmai.Replace(valor.ToString(), "Y"));
            valor = new StringBuilder(regAEmin.Replace(valor.ToString(), "ae"));
            valor = new StringBuilder(regAEmai.Replace(valor.ToString(), "AE"));
            valor = new StringBuilder(regOEmin.Replace(valor.ToString(), "oe"));
            valor = new StringBuilder(regOEmai.Replace(valor.ToString(), "OE"));
            valor = new StringBuilder(regCmin.Replace(valor.ToString(), "c"));
            valor = new StringBuilder(regCmai.Replace(valor.ToString(), "C"));
            valor = new StringBuilder(regDmai.Replace(valor.ToString(), "D"));
            valor = new StringBuilder(regNmin.Replace(valor.ToString(), "n"));
            valor = new StringBuilder(regNmai.Replace(valor.ToString(), "N"));
            valor = new StringBuilder(regSmin.Replace(valor.ToString(), "s"));
            valor = new StringBuilder(regSmai.Replace(valor.ToString(), "S"));
            // '&' must be escaped before '<', '>' and the quotes. Running it later would turn
            // "&lt;" into "&amp;lt;".
            valor = new StringBuilder(regEcomercia.Replace(valor.ToString(), "&amp;"));
            valor = new StringBuilder(regMenor.Replace(valor.ToString(), "&lt;"));
            valor = new StringBuilder(regMaior.Replace(valor.ToString(), "&gt;"));
            valor = new StringBuilder(regAspaDupla.Replace(valor.ToString(), "&quot;"));
            valor = new StringBuilder(regAspaSimpres.Replace(valor.ToString(), "&#39;"));
            valor = new StringBuilder(regPrimeiro.Replace(valor.ToString(), "1"));
            valor = new StringBuilder(regSegudno.Replace(valor.ToString(), "2"));
            valor = new StringBuilder(regTerceiro.Replace(valor.ToString(), "3"));
            // The characters inserted by the entities ('&', '#', ';', letters and digits) all lie
            // below 123, so this step leaves them intact.
            valor = new StringBuilder(regOutros.Replace(valor.ToString(), " "));

            // Trimmed again because control characters at either end have just become spaces.
            return valor.ToString().Trim();
        }
    }
}
