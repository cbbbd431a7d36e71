/*
 * Loads one financial-alert configuration by its key and turns a missing row into a business-rule
 * error, so callers never receive null. The context is either supplied by the caller, letting this
 * lookup share its unit of work, or created here.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro
{
    public class PesquisarRotinasAutomaticasAlertaFinanceiro
    {
        private DataBaseEntities db;

        public PesquisarRotinasAutomaticasAlertaFinanceiro(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasAlertaFinanceiro Pesquisar(int codConfiguracao)
        {
            var rotina = db.TAB_RotinasAutomaticasAlertaFinanceiro.Find(codConfiguracao);

            if (rotina == null)
                throw new RegraDeNegocioException("Configuração de alerta financeiro não encontrada, realize a pesquisa novamente.");

            return rotina;
        }
    }
}
