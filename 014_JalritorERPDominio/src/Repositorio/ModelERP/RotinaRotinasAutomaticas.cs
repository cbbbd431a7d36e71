/*
 * Numbers the kinds of automatic routine, from 1 to 12 without gaps. They cover financial alerts,
 * pre-sale cancellation, several integrations, SQL routines, automatic CT-e posting, and sending
 * reports and messages.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum RotinaRotinasAutomaticas
    {
        [Description("Alerta Financeiro")]
        AlertaFinanceiro = 1,
        [Description("Cancelamento de Pré-venda")]
        CancelamentoDocumentosPreVenda = 2,
        /// <summary>
        /// Several values here are integrations with outside systems, and each keeps its own
        /// number. A new routine takes 13 rather than reusing an existing value.
        /// </summary>
        [Description("Integração Botrix")]
        IntegracaoBotrix = 3,
        [Description("Rotinas SQL")]
        RotinasSQL = 4,
        [Description("Integração Giver")]
        IntegracaoGiver = 5,
        [Description("Integração Fusion")]
        IntegracaoFusion = 6,
        [Description("Envio de Relatórios")]
        EnvioDeRelatorios = 7,
        [Description("Integração Conciliadoras Cartões")]
        IntegracaoConciliadorasCartoes = 8,
        [Description("Lançamento Automatico de CTe")]
        LancamentoAutomaticoCTe = 9,
        [Description("Integração de Remessas/Retornos")]
        IntegracaoRemessasRetornos = 10,
        [Description("Integração Acode")]
        IntegracaoAcode = 11,
        [Description("Envio de Mensagens")]
        EnvioDeMensagens = 12,
    }
}
