namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    /// <summary>
    /// Classe criada para guardar todos os valores que compõem o Custo de Reposição do Produto
    /// </summary>
    public class MV_ProdutoCustoReposicao
    {
        /// <summary>
        /// Valor Unitário do Produto
        /// </summary>
        public decimal ValorUnitario { get; set; }

        /// <summary>
        /// Valor do Frete
        /// </summary>
        public decimal? ValorFrete { get; set; }

        /// <summary>
        /// Valor do Frete do CTE
        /// </summary>
        public decimal? ValorFreteCTE { get; set; }

        /// <summary>
        /// Valor do IPI
        /// </summary>
        public decimal? ValorIPI { get; set; }

        /// <summary>
        /// Valor das Despesas Acessórias
        /// </summary>
        public decimal? ValorDespesasAcessorias { get; set; }

        /// <summary>
        /// Valor da Substituição Tributária
        /// </summary>
        public decimal? ValorSubstituicaoTributaria { get; set; }

        /// <summary>
        /// Valor do FCPST
        /// </summary>
        public decimal? ValorFCPST { get; set; }

        /// <summary>
        /// Valor da Guia de ST
        /// </summary>
        public decimal? ValorGuiaST { get; set; }

        /// <summary>
        /// Valor do Diferencial de Alíquota
        /// </summary>
        public decimal? ValorDiferencialAliquota { get; set; }

        /// <summary>
        /// Valor do Desconto
        /// </summary>
        public decimal? ValorDesconto { get; set; }

        /// <summary>
        /// Valor do Abatimento
        /// </summary>
        public decimal? ValorAbatimento { get; set; }

        /// <summary>
        /// Valor do ICMS
        /// </summary>
        public decimal? ValorICM { get; set; }

        /// <summary>
        /// Valor do PIS
        /// </summary>
        public decimal? ValorPIS { get; set; }

        /// <summary>
        /// Valor do COFINS
        /// </summary>
        public decimal? ValorCOFINS { get; set; }

        /// <summary>
        /// Valor do COFINS Importação
        /// </summary>
        public decimal? ValorCOFINSImportacao { get; set; }

        /// <summary>
        /// Valor do Desconto do Processo de Importação
        /// </summary>
        public decimal? ValorDescontoProcessoImportacao { get; set; }

        /// <summary>
        /// Outros valores da Nota de Entrada adicionáis ao produto
        /// </summary>
        public decimal? OutrosValoresAdicionaisCompra { get; set; }

        /// <summary>
        /// Valor do II
        /// </summary>
        public decimal? ValorII { get; set; }

        /// <summary>
        /// Valor do Seguro
        /// </summary>
        public decimal? ValorSeguro { get; set; }
    }
}
