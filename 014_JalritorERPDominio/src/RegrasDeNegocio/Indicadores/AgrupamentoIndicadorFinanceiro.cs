/*
 * Defines the grouping choices for financial, DRE, invoice and order indicators, each member
 * labelled in Portuguese through DescriptionAttribute. No enum here has a 0 member, so the default
 * value matches no grouping. In the three date-grouping enums the granularities Ano to Dia take 1
 * to 6, matching PeriodoIntervalo and TipoPeriodoData, while the numbers after 6 mean different
 * things in each enum.
 */
#region

using System.ComponentModel;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum AgrupamentoIndicadorFinanceiro
    {
        [Description("Data de Emissão - Ano")]
        DataEmissaoAno = 1,
        [Description("Data de Emissão - Semestre")]
        DataEmissaoSemestre = 2,
        [Description("Data de Emissão - Trimestre")]
        DataEmissaoTrimestre = 3,
        [Description("Data de Emissão - Mês")]
        DataEmissaoMes = 4,
        [Description("Data de Emissão - Semana")]
        DataEmissaoSemana = 5,
        [Description("Data de Emissão - Dia")]
        DataEmissaoDia = 6,
        [Description("Empresa")]
        Empresa = 7,
        [Description("Centros de Custo")]
        CentrosDeCusto = 8
    }

    /// <summary>
    /// Periodo is the constant expression 1 + 6, evaluated at compile time to 7, one past
    /// DataEmissaoDia; as a number it equals AgrupamentoIndicadorFinanceiro.Empresa, so the two
    /// enums cannot be told apart by value alone.
    /// </summary>
    public enum AgrupamentoIndicadorFinanceiroDre
    {
        [Description("Período")]
        Periodo = 1 + 6
    }

    /// <summary>
    /// Invoice grouping runs contiguously from 1 to 18 and, unlike the order grouping, includes
    /// CentrosDeCusto at 16.
    /// </summary>
    public enum AgrupamentoIndicadorNotas
    {
        [Description("Data de Emissão - Ano")]
        DataEmissaoAno = 1,
        [Description("Data de Emissão - Semestre")]
        DataEmissaoSemestre = 2,
        [Description("Data de Emissão - Trimestre")]
        DataEmissaoTrimestre = 3,
        [Description("Data de Emissão - Mês")]
        DataEmissaoMes = 4,
        [Description("Data de Emissão - Semana")]
        DataEmissaoSemana = 5,
        [Description("Data de Emissão - Dia")]
        DataEmissaoDia = 6,
        [Description("Empresa")]
        Empresa = 7,
        [Description("Natureza de Operação")]
        NaturezaOperacao = 8,
        [Description("Cliente")]
        Cliente = 9,
        [Description("Cidade")]
        Cidade = 10,
        [Description("Estado")]
        Estado = 11,
        [Description("Vendedor")]
        Vendedor = 12,
        [Description("Produto")]
        Produto = 13,
        [Description("Grupo de Produto")]
        GrupoProduto = 14,
        [Description("Categoria")]
        Categoria = 15,
        [Description("Centros de Custo")]
        CentrosDeCusto = 16,
        [Description("Marca de Produto")]
        MarcaProduto = 17,
        [Description("Grupo de Similaridade")]
        GrupoSimilaridade = 18
    }

    /// <summary>
    /// Up to Vendedor at 12 the numbers match AgrupamentoIndicadorNotas, but VendedorAuxiliar takes
    /// 13 here, so Produto is 14 rather than 13 and GrupoSimilaridade is 19 rather than 18;
    /// converting between the two enums by number mislabels every later member.
    /// </summary>
    public enum AgrupamentoIndicadorPedidos
    {
        [Description("Data de Emissão - Ano")]
        DataEmissaoAno = 1,
        [Description("Data de Emissão - Semestre")]
        DataEmissaoSemestre = 2,
        [Description("Data de Emissão - Trimestre")]
        DataEmissaoTrimestre = 3,
        [Description("Data de Emissão - Mês")]
        DataEmissaoMes = 4,
        [Description("Data de Emissão - Semana")]
        DataEmissaoSemana = 5,
        [Description("Data de Emissão - Dia")]
        DataEmissaoDia = 6,
        [Description("Empresa")]
        Empresa = 7,
        [Description("Natureza de Operação")]
        NaturezaOperacao = 8,
        [Description("Cliente")]
        Cliente = 9,
        [Description("Cidade")]
        Cidade = 10,
        [Description("Estado")]
        Estado = 11,
        [Description("Vendedor")]
        Vendedor = 12,
        [Description("Vendedor Auxiliar")]
        VendedorAuxiliar = 13,
        [Description("Produto")]
        Produto = 14,
        [Description("Grupo de Produto")]
        GrupoProduto = 15,
        [Description("Categoria")]
        Categoria = 16,
        [Description("Marca de Produto")]
        MarcaProduto = 17,
        [Description("Status Pedido")]
        StatusPedido = 18,
        [Description("Grupo de Similaridade")]
        GrupoSimilaridade = 19
    }
}
