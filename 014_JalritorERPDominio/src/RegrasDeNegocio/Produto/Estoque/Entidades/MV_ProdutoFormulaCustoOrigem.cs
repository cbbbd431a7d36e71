/*
 * Holds the cost components of the source behind a product's cost formula. It also carries the
 * origin's average and commercial average values and a second set of tax values suffixed Entrada.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public class MV_ProdutoFormulaCustoOrigem
    {
        /// <summary>
        /// Only this field is a plain decimal. Every other field is nullable, so a missing
        /// component is null rather than 0 and must be defaulted before any arithmetic.
        /// </summary>
        public decimal ValorUnitario { get; set; }
        public decimal? ValorFrete { get; set; }
        public decimal? ValorFreteCTE { get; set; }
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
        /// <summary>
        /// Named OutrosValoresAdicionaisCompra here, while the kardex cost classes call the similar
        /// field OutrosValoresAdicionais.
        /// </summary>
        public decimal? OutrosValoresAdicionaisCompra { get; set; }
        public decimal? ValorII { get; set; }
        public decimal? ValorSeguro { get; set; }
        public decimal? ValorCustoMedioOrigem { get; set; }
        public decimal? ValorMedioComercialOrigem { get; set; }
        public decimal? ValorIPIEntrada { get; set; }
        public decimal? ValorSTEntrada { get; set; }
        public decimal? ValorFCPSTEntrada { get; set; }
        public decimal? ValorICMEntrada { get; set; }
        public decimal? ValorPISEntrada { get; set; }
        public decimal? ValorCofinsEntrada { get; set; }
    }
}
