using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A promotion rule as the mobile app reads it (0, false or the minimum date where the rule
    /// leaves a value empty).
    /// </summary>
    public class RegraPromocao
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public int CodProdutosGrupos { get; set; }
        public int CodProdutosMarcas { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public decimal QuantidadeMinima { get; set; }
        public int? PrazoMaximo { get; set; }
        public decimal PercentualDescontoUnitario { get; set; }
        public DateTime DataUltimaAlteracao { get; set; }
        public bool Ativo { get; set; }
        public decimal ValorDescontoUnitario { get; set; }
        public int QuantidadeItensPromocionais { get; set; }
        public bool ConsiderarRegraPorProduto { get; set; }
    }
}
