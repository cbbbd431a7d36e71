/*
 * Numbers the tabs of the automatic routines menu from 1 to 17, with no Description attributes.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas
{
    /// <summary>
    /// Enumerador dos tabs do menu de rotinas automáticas
    /// </summary>
    public enum Guia
    {
        Keune = 1,
        Sofit = 2,
        Qion = 3,
        AlertaFinanceiro = 4,
        ConsultaLogs = 5,
        Configuracao = 6,
        CancelamentoDocumentos = 7,
        Botrix = 8,
        RotinasSQL=9,
        Giver = 10,
        Fusion = 11,
        EnvioRelatorios = 12,
        ConciliadoraCartoes = 13,
        LancamentoCTE = 14,

        /// <summary>
        /// Numbering continues at 15 after the blank line, so the sequence has no gaps and ends at
        /// 17.
        /// </summary>
        IntegracaoRemessasRetornos = 15,
        IntegracaoEnvioXmlAcode = 16,
        EnvioMensagens = 17,
    }
}
