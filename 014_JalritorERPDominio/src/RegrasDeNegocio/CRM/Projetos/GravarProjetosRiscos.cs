/*
 * Creates or updates project risks and flips the overcome flag of a risk. When editing, Gravar
 * loads the stored row. It then takes the project and risk type from the input or the database,
 * copies the fields and validates. It adds the row or marks it modified, and saves only when
 * PersisteEntidade is true. AtualizaRiscoSuperado works on a row already stored and saves at once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.RiscosTipos;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos {
    public class GravarProjetosRiscos {

        private DataBaseEntities _db;

        public GravarProjetosRiscos(DataBaseEntities db = null) {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public crm_TAB_ProjetosRiscos Gravar(ProjetosRiscos risco, bool PersisteEntidade) {
            try {
                var gravarRisco = new crm_TAB_ProjetosRiscos();
                var tipoValidacao = TipoDeValidacao.Novo;
                if (risco.Edit) {
                    // In edit mode the stored row is loaded by Cod; if it is absent, a business
                    // error ends the call before anything is changed.
                    gravarRisco = _db.crm_TAB_ProjetosRiscos.Find(risco.Cod);
                    if (gravarRisco == null)
                        throw new RegraDeNegocioException("Risco não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    tipoValidacao = TipoDeValidacao.Atualizar;
                }

                crm_TAB_Projetos projeto = null;
                crm_TAB_ProjetosRiscosTipos riscoTipo = null;

                if (risco.crm_TAB_Projetos == null)
                    projeto = new PesquisarProjetos(_db).Pesquisar(risco.CodProjetos);
                else projeto = risco.crm_TAB_Projetos;
                // The type is looked up only when no navigation object is given and the code is
                // positive. For example, with code 0 and no object, riscoTipo stays null and no
                // type entity is attached.
                if (risco.crm_TAB_ProjetosRiscosTipos == null && risco.CodProjetosRiscosTipos > 0)
                    riscoTipo = new PesquisarProjetosRiscosRipos(_db).Pesquisar(risco.CodProjetosRiscosTipos);
                else riscoTipo = risco.crm_TAB_ProjetosRiscosTipos;

                gravarRisco.CodProjetos = risco.CodProjetos;
                gravarRisco.crm_TAB_Projetos = projeto;
                gravarRisco.CodProjetosRiscosTipos = risco.CodProjetosRiscosTipos;
                gravarRisco.crm_TAB_ProjetosRiscosTipos = riscoTipo;
                gravarRisco.Descricao = risco.Descricao;
                gravarRisco.RiscoSuperado = risco.RiscoSuperado;
                
                // Validar runs before Add or the Modified mark, so if it throws, a new record is
                // not added to the context.
                gravarRisco.Validar(tipoValidacao, _db);

                if (risco.Edit)
                    _db.Entry(gravarRisco).State = System.Data.Entity.EntityState.Modified;
                else _db.crm_TAB_ProjetosRiscos.Add(gravarRisco);

                // False leaves the change pending for a caller that shares the context and saves
                // later.
                if (PersisteEntidade)
                    _db.SaveChanges();

                return gravarRisco;
            }
            catch (RegraDeNegocioException ex) {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Inverts RiscoSuperado on the stored row, so true becomes false and false becomes true,
        /// then saves immediately. Because it calls SaveChanges, any other pending changes in a
        /// shared context are saved too.
        /// </summary>
        public void AtualizaRiscoSuperado(int codProjetosRiscos) {
            try {
                var gravarRisco = new crm_TAB_ProjetosRiscos();
                gravarRisco = _db.crm_TAB_ProjetosRiscos.Find(codProjetosRiscos);
                if (gravarRisco == null)
                    throw new RegraDeNegocioException("Risco não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                gravarRisco.RiscoSuperado = !gravarRisco.RiscoSuperado;
                _db.Entry(gravarRisco).State = System.Data.Entity.EntityState.Modified;
                _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex) {
                // Business errors are rethrown with the same message and the original as the inner
                // exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
