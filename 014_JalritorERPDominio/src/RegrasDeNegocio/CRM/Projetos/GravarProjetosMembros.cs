/*
 * Inserts or updates a project member row, resolving both the parent project and the member's
 * contact either from navigation objects already on the entity or by key lookup. After copying
 * function and commission percentage it validates, then adds or marks the row modified, and saves
 * only when PersisteEntidade is true, so callers can group several writes on one context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class GravarProjetosMembros
    {
        private DataBaseEntities _db;
        public GravarProjetosMembros(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        public crm_TAB_ProjetosMembros Gravar(ProjetosMembros membro, bool PersisteEntidade)
        {
            try
            {

                crm_TAB_ProjetosMembros membrobd = new crm_TAB_ProjetosMembros();

                TipoDeValidacao TipoValidacao = TipoDeValidacao.Incluir;

                // Edit true loads the stored member by Cod and validates as an update; false fills
                // a new row validated as an insert.
                if (membro.Edit)
                {
                    membrobd = _db.crm_TAB_ProjetosMembros.Find(membro.Cod);

                    if (membrobd == null)
                        throw new RegraDeNegocioException("Membro não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    TipoValidacao = TipoDeValidacao.Alterar;
                }

                crm_TAB_Projetos projeto = null;

                TAB_Contatos contatos = null;

                // A project attached to the entity, possibly unsaved, is preferred over a lookup
                // by CodProjetos, which throws when the key is unknown.
                if (membro.crm_TAB_Projetos == null)
                    projeto = new PesquisarProjetos(_db).Pesquisar(membro.CodProjetos);
                else
                    projeto = membro.crm_TAB_Projetos;

                // The contact is looked up in TAB_Contatos using CodUsuariosResponsavel as its
                // key.
                if (membro.TAB_Contatos == null)
                    contatos = _db.TAB_Contatos.Find(membro.CodUsuariosResponsavel);
                else
                    contatos = membro.TAB_Contatos;

                membrobd.CodProjetos = membro.CodProjetos;
                membrobd.crm_TAB_Projetos = projeto;
                membrobd.CodUsuariosResponsavel = membro.CodUsuariosResponsavel;
                membrobd.TAB_Contatos = contatos;
                membrobd.Funcao = membro.Funcao;
                membrobd.PercentualComissao = membro.PercentualComissao;

                membrobd.Validar(TipoValidacao, _db);

                if (membro.Edit)
                    _db.Entry(membrobd).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.crm_TAB_ProjetosMembros.Add(membrobd);

                if (PersisteEntidade)
                    _db.SaveChanges();
                return membrobd;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rethrown with the same message, the original kept as
                // inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }

        }
    }
}
