/*
 * Inserts or updates a project risk type from a ProjetosRiscosTipos model. Edit selects the path:
 * true loads the existing row by Cod and validates for change, while false starts a new entity and
 * validates for creation. The same three fields are copied in both cases before validation. The
 * entity is then marked modified or added, and saved when PersisteEntidade is true.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.RiscosTipos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.RiscosTipos
{
    public class GravarProjetosRiscosTipos
    {
        private DataBaseEntities _db { get; set; }
        public GravarProjetosRiscosTipos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// PersisteEntidade has no default, so every caller must state whether this call saves or
        /// leaves the change for a later SaveChanges on the shared context.
        /// </summary>
        public crm_TAB_ProjetosRiscosTipos Gravar(ProjetosRiscosTipos riscosTipos, bool PersisteEntidade)
        {
            try
            {

                var crmProjetosRiscosTipos = new crm_TAB_ProjetosRiscosTipos();
                var tipoValidacao = TipoDeValidacao.Criar;

                if (riscosTipos.Edit)
                {
                    // On edit, a Cod with no row throws instead of falling back to an insert.
                    crmProjetosRiscosTipos = _db.crm_TAB_ProjetosRiscosTipos.Find(riscosTipos.Cod);
                    if (crmProjetosRiscosTipos == null)
                        throw new RegraDeNegocioException("Tipo do Risco não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoValidacao = TipoDeValidacao.Alterar;
                }

                crmProjetosRiscosTipos.Descricao = riscosTipos.Descricao;
                crmProjetosRiscosTipos.Nivel = riscosTipos.Nivel;
                crmProjetosRiscosTipos.Cor = riscosTipos.Cor;


                // Runs after the fields are copied, so it checks the new values. It also runs
                // before Add, so a rejected new entity never enters the context.
                crmProjetosRiscosTipos.Validar(tipoValidacao, _db);

                // The found row is already tracked, and setting Modified marks all of its
                // properties for update.
                if (riscosTipos.Edit)
                    _db.Entry(crmProjetosRiscosTipos).State = EntityState.Modified;
                else
                    _db.crm_TAB_ProjetosRiscosTipos.Add(crmProjetosRiscosTipos);

                if (PersisteEntidade)
                    _db.SaveChanges();

                return crmProjetosRiscosTipos;

            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule failures are wrapped in a new RegraDeNegocioException that keeps
                // the message and holds the original as inner exception. Any other exception
                // propagates as is.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
