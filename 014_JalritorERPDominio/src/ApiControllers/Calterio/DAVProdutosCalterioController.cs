/*
 * Holds the product line DTO for DAV results, where the signed Diferenca is kept out of JSON and
 * exposed as two non-negative fields.
 */
using Newtonsoft.Json;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [System.Web.Http.RoutePrefix("api")]
    public class DAVProdutosCalterioController : System.Web.Http.ApiController
    {
        public class DAVProdutos
        {
            public int Codigo { get; set; }
            public string CodigoBarras { get; set; }
            public string Descricao { get; set; }
            public decimal Quantidade { get; set; }
            public decimal ValorUnitario { get; set; }
            public string Unidade { get; set; }
            /// <summary>
            /// A Diferenca of -2.5 gives Desconto 2.5 and Acrescimo 0, a Diferenca of 3 gives
            /// Acrescimo 3 and Desconto 0, and zero gives 0 for both.
            /// </summary>
            public decimal Desconto { get { return Diferenca < 0 ? System.Math.Abs(Diferenca) : 0; } }
            public decimal Acrescimo { get { return Diferenca > 0 ? Diferenca : 0; } }
            public decimal ValorTotal { get; set; }
            public string Tipo { get; set; }
            public string Localizacao { get; set; }
            [JsonIgnore]
            public decimal Diferenca { get; set; }
        }
    }
}
