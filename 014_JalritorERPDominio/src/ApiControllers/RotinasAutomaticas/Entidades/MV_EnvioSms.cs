/*
 * Bundles what one SMS send uses: client and company names, phone, provider type and environment,
 * credentials, the long-SMS flag, both automatic-routine configuration rows and the titles to
 * report. The class is internal, so only its own assembly can use it.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas.Entidades
{
    class MV_EnvioSms
    {
        #region Construtor
        public MV_EnvioSms()
        {
            // Created empty, so report code can loop over the titles without a null check.
            FinanceiroTitulos = new List<MV_FinanceiroTitulos>();
        }
        #endregion

        #region Propriedades
        public string DescricaoCliente { get; set; }
        public string DescricaoEmpresa { get; set; }
        public bool HabilitarEnvioSMSLongo { get; set; }
        public string Senha { get; set; }
        public string Telefone { get; set; }
        public Repositorio.ModelERP.TipoAmbienteProvedor TipoAmbienteProvedor { get; set; }
        public Util.TipoProvedor TipoProvedor { get; set; }
        public string Token { get; set; }
        public string Usuario { get; set; }
        
        public Repositorio.ModelERP.TAB_RotinasAutomaticasAlertaFinanceiro TAB_RotinasAutomaticasAlertaFinanceiro { get; set; }
        public Repositorio.ModelERP.TAB_RotinasAutomaticasEnvioMensagens TAB_RotinasAutomaticasEnvioMensagens { get; set; }

        #endregion Propriedades

        #region Objetos Relatórios

        public List<MV_FinanceiroTitulos> FinanceiroTitulos { get; set; }

        #endregion
    }
}
