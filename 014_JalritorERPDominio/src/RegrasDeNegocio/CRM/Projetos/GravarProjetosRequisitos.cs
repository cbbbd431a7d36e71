/*
 * Inserts or updates a project requirement with description, priority and text. Editing loads the
 * stored row by Cod and validates as an update; inserting starts a blank row validated as an
 * insert. The parent project is taken from the entity when attached or looked up by CodProjetos,
 * and the row is added or marked modified, saved only when PersisteEntidade is true.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class GravarProjetosRequisitos
    {
        private DataBaseEntities _db;
        public GravarProjetosRequisitos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        public crm_TAB_ProjetosRequisitos Gravar(ProjetosRequisitos requisito, bool PersisteEntidade)
        {
            try
            {
                crm_TAB_ProjetosRequisitos requisitobd = new crm_TAB_ProjetosRequisitos();

                TipoDeValidacao TipoValidacao = TipoDeValidacao.Incluir;

                if (requisito.Edit)
                {
                    requisitobd = _db.crm_TAB_ProjetosRequisitos.Find(requisito.Cod);

                    if (requisitobd == null)
                        throw new RegraDeNegocioException("Requisito não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    TipoValidacao = TipoDeValidacao.Alterar;
                }

                crm_TAB_Projetos projeto = null;

                // An attached project entity is used directly, which also lets a requirement be
                // linked to a project still pending in the same context; a lookup miss throws a
                // business-rule error.
                if (requisito.crm_TAB_Projetos == null)
                    projeto = new PesquisarProjetos(_db).Pesquisar(requisito.CodProjetos);
                else
                    projeto = requisito.crm_TAB_Projetos;

                requisitobd.CodProjetos = requisito.CodProjetos;
                requisitobd.crm_TAB_Projetos = projeto;
                requisitobd.Descricao = requisito.Descricao;
                requisitobd.Prioridade = requisito.Prioridade;
                requisitobd.Texto = requisito.Texto;

                // Validation sees the fully copied values before the row is added or marked
                // modified.
                requisitobd.Validar(TipoValidacao, _db);

                if (requisito.Edit)
                    _db.Entry(requisitobd).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.crm_TAB_ProjetosRequisitos.Add(requisitobd);

                if (PersisteEntidade)
                    _db.SaveChanges();
                return requisitobd;
            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrown with the same message and the original as inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }

        }
    }
}
