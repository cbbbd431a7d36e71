using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos
{
    /// <summary>
    /// Enumerador para pegar o valor base de origem para sugestão de preço
    /// </summary>
    public enum TipoValorBaseOrigem
    {
        /// <summary>
        /// Source of the base value that the price suggestion starts from. The values start at 1,
        /// so zero is not a valid option.
        /// </summary>
        [Description("Tabela de Preço")]
        TabelaPreco = 1,
        [Description("Custo do Produto")]
        Custo = 2,
        [Description("Custo Médio do Produto")]
        CustoMedio = 3,
        [Description("Custo de Reposição")]
        CustoReposicao = 4,
        [Description("Valor Comercial")]
        ValorComercial = 5,
        [Description("Valor Médio Comercial")]
        ValorMedioComercial = 6
    }
}
