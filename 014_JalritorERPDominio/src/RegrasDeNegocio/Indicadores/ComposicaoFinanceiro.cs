/*
 * Defines the value components that financial, invoice and order indicators can be built from,
 * each labelled through DescriptionAttribute.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    /// <summary>
    /// Debit components take 1 to 5 and credit components take 6 to 10, so a range check on the
    /// number separates the two sides; ValorNumerico at 8 falls inside the credit range.
    /// </summary>
    public enum ComposicaoFinanceiro
    {
        //Despesas (Débito)
        [Description("Despesas")]
        Despesas = 1,
        [Description("Custos Fixos")]
        CustosFixos = 2,
        [Description("Custos Variáveis")]
        CustosVariaveis = 3,
        [Description("Custos Financeiros")]
        CustosFinanceiros = 4,
        [Description("Investimentos")]
        Investimentos = 5,

        //Receitas (Crédito)
        [Description("Receitas")]
        Receitas = 6,
        [Description("Outras Receitas")]
        OutrasReceitas = 7,
        [Description("Valor")]
        ValorNumerico = 8,
        [Description("Receita Financeira")]
        ReceitaFinanceira = 9,
        [Description("Receita Investimentos")]
        ReceitaInvestimentos = 10
    }
    /// <summary>
    /// ValorTotal is labelled as the products value, not a total. ValorComercial and
    /// ValorMedioComercial take 9 and 10 here but 5 and 6 in ComposicaoPedidos, so the two enums
    /// agree in meaning only for their first three numbers.
    /// </summary>
    public enum ComposicaoNotas
    {
        [Description("Valor Produtos")]
        ValorTotal = 1,
        [Description("Valor IPI")]
        ValorIPI = 2,
        [Description("Valor ST")]
        ValorSubstituicaoTributaria = 3,
        [Description("Valor Frete")]
        ValorFrete = 4,
        [Description("Valor Descontos")]
        ValorDesconto = 5,
        [Description("Valor Despesas Acessórias")]
        ValorDespesas = 6,
        [Description("Valor Acréscimos")]
        ValorAcrescimo = 7,
        [Description("Valor Fundo Combate a Pobreza")]
        ValorFCPST = 8,
        [Description("Valor Comercial")]
        ValorComercial = 9,
        [Description("Valor Médio Comercial")]
        ValorMedioComercial = 10
    }

    public enum ComposicaoPedidos
    {
        [Description("Valor Produtos")]
        ValorProduto = 1,
        [Description("Valor IPI")]
        ValorIPI = 2,
        [Description("Valor ICMS ST")]
        ValorICMSST = 3,
        [Description("Valor Desconto")]
        ValorDesconto = 4,
        [Description("Valor Comercial")]
        ValorComercial = 5,
        [Description("Valor Médio Comercial")]
        ValorMedioComercial = 6
    }
}
