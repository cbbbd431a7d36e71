using System.ComponentModel;

namespace Jalritor.Integracoes.Bancos.Entidades
{
    /// <summary>
    /// Where the bank's API calls go: its test (homologation) or production address.
    /// </summary>
    public enum Ambiente
    {
        [Description("Produção")]
        Producao = 1,
        [Description("Homologação")]
        Homologacao = 2
    }

    /// <summary>
    /// The Sicredi API a bank account uses, as the bank's register stores its number.
    /// </summary>
    public enum VersaoAPISicredi
    {
        [Description("API Cobrança V1")]
        VersaoAPI1 = 1,
        [Description("API Cobrança V2")]
        VersaoAPI2 = 2,
        [Description("API Ecomm")]
        APIEcomm = 3
    }

    /// <summary>
    /// The version of Banco do Brasil's Pix API (1 unless the register says otherwise).
    /// </summary>
    public enum VersaoAPIPixBB
    {
        [Description("V1")]
        v1 = 1,
        [Description("V2")]
        v2 = 2
    }

    /// <summary>
    /// How a boleto's discount is given.
    /// </summary>
    public enum TipoDeDesconto
    {
        [Description("Sem desconto")]
        SemDesconto = 0,
        [Description("Valor fixo até a data informada")]
        Valorfixo = 1,
        [Description("Percentual até a data informada")]
        Percentual = 2,
        [Description("Valor por dia de antecipação")]
        ValorPorDiaAntecipacao = 3,
        [Description("Valor por dia útil de antecipação")]
        ValorPorAntecipacaoDiaUtil = 4,
        [Description("Percentual por dia corrido de antecipação")]
        PercentualAntecipacaoDiaCorrido = 5,
        [Description("Isento")]
        Isento = 6
    }

    /// <summary>
    /// How a boleto's late interest is charged.
    /// </summary>
    public enum TipoDeJurosMora
    {
        [Description("Isento")]
        Isento = 0,
        [Description("Valor fixo por dia")]
        ValorfixoPorDia = 1,
        [Description("Taxa mensal")]
        TaxaMensal = 2,
        [Description("Dispensar")]
        Dispensar = 3
    }

    /// <summary>
    /// How a boleto's fine is charged.
    /// </summary>
    public enum TipoDeMulta
    {
        [Description("Isento")]
        Isento = 0,
        [Description("Valor fixo")]
        ValorfixoPorDia = 1,
        [Description("Percentual")]
        Percentual = 2
    }

    /// <summary>
    /// The kind of document the boleto charges (its code at the bank).
    /// </summary>
    public enum TipoTitulo
    {
        [Description("Duplicata mercantil")]
        DuplicataMercantil = 2,
        [Description("Duplicata de serviço")]
        DuplicataServico = 4,
        [Description("Nota promissória")]
        NotaPromissoria = 12,
        [Description("Recibo")]
        Recibo = 17,
        [Description("Outros")]
        Outros = 99
    }

    /// <summary>
    /// Which credit bureau a boleto unpaid after NumeroDiasNegativacao days is reported to.
    /// </summary>
    public enum OrgaoNegativador
    {
        [Description("Nenhum")]
        Nenhum = 0,
        [Description("Serasa")]
        Serasa = 1,
        [Description("SPC")]
        SPC = 2
    }
}
