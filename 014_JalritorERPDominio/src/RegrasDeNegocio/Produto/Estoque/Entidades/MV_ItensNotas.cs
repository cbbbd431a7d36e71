/*
 * Carries the net quantity and the value components of one invoice item, together with its ST and
 * NCM codes.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public class MV_ItensNotas
    {
        public string ST { get; set; }
        public decimal QuantidadeLiquida { get; set; }
        /// <summary>
        /// Most values are nullable and read as null when not filled. QuantidadeLiquida,
        /// ValorFreteCTE and ValorICMSCTE are plain decimals that read 0 instead, so callers must
        /// handle the two groups differently.
        /// </summary>
        public decimal? ValorUnitario { get; set; }
        public decimal? ValorFrete { get; set; }
        public decimal ValorFreteCTE { get; set; }
        public decimal ValorICMSCTE { get; set; }
        public decimal? ValorIPI { get; set; }
        public decimal? ValorDespesasAcessorias { get; set; }
        public decimal? ValorSubstituicaoTributaria { get; set; }
        public decimal? ValorFCPST { get; set; }
        public decimal? ValorGuiaST { get; set; }
        public decimal? ValorGuiaFCPST { get; set; }
        public decimal? ValorDiferencialAliquota { get; set; }
        public decimal? ValorDesconto { get; set; }
        public decimal? ValorAbatimento { get; set; }
        public decimal? ValorICM { get; set; }
        public decimal? ValorPIS { get; set; }
        public decimal? ValorCOFINS { get; set; }
        public decimal? ValorCOFINSImportacao { get; set; }
        public decimal? ValorDescontoProcessoImportacao { get; set; }
        public decimal? ValorII { get; set; }
        public decimal? OutrosValoresAdicionais { get; set; }
        public decimal? ValorSeguro { get; set; }
        public decimal? ValorICMSSTRetidoCompra { get; set; }
        public string NCM { get; set; }
    }
}
