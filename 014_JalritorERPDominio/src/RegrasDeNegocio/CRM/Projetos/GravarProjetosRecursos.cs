/*
 * Inserts or updates a project resource row from an MV_ProjetosRecursos object, copying only the
 * project link and description. The stored row is loaded by Cod when Edit is true, the project
 * comes from the object or a lookup by CodProjetos, and after validation the row is added or
 * marked modified; saving waits for PersisteEntidade, which ImportarProjeto passes as false when
 * it copies resources.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class GravarProjetosRecursos
    {
        private DataBaseEntities _db;
        public GravarProjetosRecursos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        public crm_TAB_ProjetosRecursos Gravar(MV_ProjetosRecursos Recurso, bool PersisteEntidade)
        {
            try
            {
                crm_TAB_ProjetosRecursos Recursobd = new crm_TAB_ProjetosRecursos();

                TipoDeValidacao TipoValidacao = TipoDeValidacao.Incluir;

                if (Recurso.Edit)
                {
                    // A Cod not found while editing raises a business-rule error instead of
                    // creating a new row.
                    Recursobd = _db.crm_TAB_ProjetosRecursos.Find(Recurso.Cod);

                    if (Recursobd == null)
                        throw new RegraDeNegocioException("Recurso não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    TipoValidacao = TipoDeValidacao.Alterar;
                }

                crm_TAB_Projetos projeto = null;

                // An unknown CodProjetos makes the project lookup throw a business-rule error.
                if (Recurso.crm_TAB_Projetos == null)
                    projeto = new PesquisarProjetos(_db).Pesquisar(Recurso.CodProjetos);
                else
                    projeto = Recurso.crm_TAB_Projetos;


                Recursobd.CodProjetos = Recurso.CodProjetos;
                Recursobd.crm_TAB_Projetos = projeto;
                Recursobd.Descricao = Recurso.Descricao;

                Recursobd.Validar(TipoValidacao, _db);

                if (Recurso.Edit)
                    _db.Entry(Recursobd).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.crm_TAB_ProjetosRecursos.Add(Recursobd);

                if (PersisteEntidade)
                    _db.SaveChanges();
                return Recursobd;
            }
            catch (RegraDeNegocioException ex)
            {
                // Same message, original kept as inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }

        }
    }
}
