/*
 * Price of one product in one price table; the group code and both change dates are left out of
 * JSON, while Preco and PercentualDescontoMaximo are serialized.
 */
using System;
using Newtonsoft.Json;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class ProdutoPreco
    {
        public int Cod { get; set; }
        public int CodProdPrecoTipo { get; set; }
        public int CodProduto { get; set; }
        public decimal Preco { get; set; }

        [JsonIgnore]
        public int CodProdutoGrupo { get; set; }
        [JsonIgnore]
        public DateTime? DataUltimaAlteracaoPreco { get; set; }
        [JsonIgnore]
        public DateTime? DataUltimaAlteracaoProduto { get; set; }
        public decimal PercentualDescontoMaximo { get; set; }
    }
}
