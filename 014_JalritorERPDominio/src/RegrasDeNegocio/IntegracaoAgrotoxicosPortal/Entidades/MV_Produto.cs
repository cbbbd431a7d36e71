/*
 * Carries product data for display, and returns PrincipioAtivo not as stored but already
 * HTML-encoded inside a span whose class comes from CssPrincipioAtivo.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicosPortal.Entidades
{
    public class MV_Produto
    {
        public int Cod { get; set; }

        public string Descricao { get; set; }

        public string CssPrincipioAtivo { get; set; }

        private string _principioAtivo;

        public string PrincipioAtivo
        {
            get
            {
                // Only the stored text is encoded, while the class value is concatenated as given;
                // a null stored value becomes an empty string, giving an empty span.
                return "<span class=\"" + CssPrincipioAtivo + "\">" + System.Net.WebUtility.HtmlEncode(_principioAtivo) + "</span>";
            }
            set
            {
                _principioAtivo = value;
            }
        }

        public string Mapa { get; set; }

        public string UnidadeVenda { get; set; }
    }
}
