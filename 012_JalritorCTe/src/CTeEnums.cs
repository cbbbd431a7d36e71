using System.ComponentModel;

namespace Jalritor.CT_e
{
    /// <summary>
    /// Values are the two-digit state codes. The correction and cancellation events build their
    /// enum names from these numbers, e.g. "Item" + 35.
    /// </summary>
    public enum Tipo_Cod_Estados_IBGE
    {
        RO = 11,
        AC = 12,
        AM = 13,
        RR = 14,
        PA = 15,
        AP = 16,
        TO = 17,

        MA = 21,
        PI = 22,
        CE = 23,
        RN = 24,
        PB = 25,
        PE = 26,
        AL = 27,
        SE = 28,
        BA = 29,

        MG = 31,
        ES = 32,
        RJ = 33,
        SP = 35,

        PR = 41,
        SC = 42,
        RS = 43,

        MS = 50,
        MT = 51,
        GO = 52,
        DF = 53

    }

    public enum CTeOS_Responsavel_Seguro
    {
        EmitenteCTe = 4,
        TomadorServico = 5
    }

    public enum CTeOS_TipoProprietario_Veiculo
    {
        TAC_Agregado = 0,
        TAC_Independente = 1,
        Outros = 2
    }
    /// <summary>
    /// Indica o documento de origem transportado pelo CT-e
    /// </summary>
    public enum Tipo_Documento_Originario
    {
        /// <summary>
        /// 4.00 - Declaração
        /// </summary>
        [Description("Declaração")]
        Declaracao = 1,
        /// <summary>
        /// 4.00 - Dutoviário 
        /// </summary>
        [Description("Dutoviário")]
        Dutoviario = 2,
        /// <summary>
        /// 4.00 - Cupom Fiscal CF-e SAT
        /// </summary>
        [Description("CF-e SAT")]
        CF_eSat = 3,
        /// <summary>
        /// 4.00 - Cupom Físcal NFC-e
        /// </summary>
        [Description("NFC-e")]
        NFC_e = 4,
        /// <summary>
        /// 4.00 - Outros
        /// </summary>
        [Description("Outros")]
        Outros = 5
    }
}

namespace Jalritor.CT_e
{
    /// <summary>
    /// File name suffixes of the saved XML (key + description + ".xml").
    /// </summary>
    public enum Tipo_Prefixo_Arquivo_CTE
    {
        [Description("-env")]
        env_,
        [Description("-procCTe")]
        dist_,
        [Description("-procEventoCTe")]
        can_,
        [Description("-can-ret")]
        can_ret_,
        [Description("-ped-CCe")]
        cart_,
        [Description("-cart")]
        cart_ret_,
        [Description("-desac")]
        desac_,
        [Description("-desac-ret")]
        desac_ret_,
        [Description("-procEventoDesac")]
        desac_dist_
    }

    /// <summary>Codes of CTe.Ide_TipoEmissao (tpEmis) that choose the contingency services.</summary>
    public enum Tipo_Emissao_CTe
    {
        Normal = 1,
        SVC_RS = 7,
        SVC_SP = 8
    }

    /// <summary>Values written to Situacao by the transmission and event replies.</summary>
    public enum SituacaoCTe
    {
        Processado = 1,
        Autorizado = 2,
        Denegado = 3,
        Erro = 3,
        Falha = 3,
        Cancelado = 4
    }
}
