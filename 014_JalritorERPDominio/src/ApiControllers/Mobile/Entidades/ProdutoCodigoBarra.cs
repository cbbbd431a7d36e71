/*
 * Barcode row for a product and grade type; DataUltimaAlteracao stays on the object but is left
 * out of JSON.
 */
using System;
using Newtonsoft.Json;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class ProdutoCodigoBarra
    {
        public int Cod { get; set; }
        public int CodProduto { get; set; }
        public string CodigoBarra { get; set; }
        public int Tipo { get; set; }
        public int CodProdutosGradeTipo { get; set; }
        [JsonIgnore]
        public DateTime? DataUltimaAlteracao { get; set; }
    }
}
