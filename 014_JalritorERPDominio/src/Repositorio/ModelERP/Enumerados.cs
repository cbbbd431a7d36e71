/*
 * Declares ERP model enums for mobile boleto layouts, DIFAL calculation modes, ICMS kinds,
 * integration-view partners, SMS provider kinds and financial alert timing. Each member carries an
 * explicit value and a Description attribute with its display text.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Starts at 0, so an unset field of this type reads as BoletoNormal.
    /// </summary>
    public enum LayoutBoletosMobile
    {
        [System.ComponentModel.Description("Boleto Normal")]
        BoletoNormal = 0,
        [System.ComponentModel.Description("Boleto Carnê")]
        BoletoCarne = 1,
        [System.ComponentModel.Description("Boleto 80mm")]
        Boleto80mm = 2
    }

	/// <summary>
	/// Starts at 1, so an unset field holds 0, which matches no member; the same holds for every
	/// enum below.
	/// </summary>
	public enum TipoCalculoDIFAL
    {
        [System.ComponentModel.Description("Por Fora/Base Única")]
        PorForaBaseUnica = 1,
        [System.ComponentModel.Description("Por Dentro/Base Dupla")]
        PorDentroBaseDupla = 2,
        // 3 is the SE ordinance's calculation in 025's TipoCalculoDIFAL.
        [System.ComponentModel.Description("Calcula Diferença")]
        CalculaDiferenca = 4,
    }

    public enum TipoICMS
    {
        [System.ComponentModel.Description("ICMS")]
        ICMS = 1,
        [System.ComponentModel.Description("ICMS ST")]
        ICMSST = 2,
    }

    public enum TipoIntegracaoViews
    {
        [System.ComponentModel.Description("Corteva")]
        Corteva = 1,
        [System.ComponentModel.Description("Basf")]
        Basf = 2,
        [System.ComponentModel.Description("Qion – Monsanto")]
        QionMonsanto = 3,
        [System.ComponentModel.Description("Clarivi")]
        Clarivi = 4,
        [System.ComponentModel.Description("SumitomoChemical")]
        SumitomoChemical = 5
    }

    /// <summary>
    /// Explicit values keep stored ids stable when members are reordered, so a new member needs an
    /// unused number.
    /// </summary>
    public enum TipoProvedor
    {
        [System.ComponentModel.Description("Zenvia")]
        Zenvia = 1,
        [System.ComponentModel.Description("KingSMS")]
        KingSMS = 2,
        // 3 is Whatsapp in the other provider enums (025, 018), whose ids this one shares.
        [System.ComponentModel.Description("TotalVoice")]
        TotalVoice = 4,
        [System.ComponentModel.Description("SMS Barato")]
        SMS_Barato = 5,
        [System.ComponentModel.Description("Gateway")]
        Gateway = 6,
        [System.ComponentModel.Description("Protocolo")]
        Protocolo = 7
    }
    public enum TipoVencimentoAlertaFinanceiro
    {
        [System.ComponentModel.Description("Antes Vencimento")]
        AntesVencimento = 1,
        [System.ComponentModel.Description("Depois Vencimento")]
        DepoisVencimento = 2
	}
}
