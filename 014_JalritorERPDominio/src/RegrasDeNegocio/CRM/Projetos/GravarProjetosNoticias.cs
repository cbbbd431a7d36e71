/*
 * Inserts or updates a project news entry: the stored row is loaded by Cod when editing, the
 * parent project and the author contact come from the entity's navigation objects or from lookups
 * by CodProjetos and CodContatos, description and text are copied, and validation runs before the
 * row is added or marked modified. SaveChanges is called only when PersisteEntidade is true.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class GravarProjetosNoticias
    {
        private DataBaseEntities _db;
        public GravarProjetosNoticias(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        public crm_TAB_ProjetosNoticias Gravar(ProjetosNoticias noticia, bool PersisteEntidade)
        {
            try
            {

                crm_TAB_ProjetosNoticias noticiabd = new crm_TAB_ProjetosNoticias();

                TipoDeValidacao TipoValidacao = TipoDeValidacao.Incluir;

                if (noticia.Edit)
                {
                    // An edit whose Cod no longer exists stops with a business-rule error telling
                    // the user to search again.
                    noticiabd = _db.crm_TAB_ProjetosNoticias.Find(noticia.Cod);

                    if (noticiabd == null)
                        throw new RegraDeNegocioException("Notícia não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    TipoValidacao = TipoDeValidacao.Alterar;
                }

                crm_TAB_Projetos projeto = null;

                TAB_Contatos contatos = null;

                // Using an attached project entity avoids a lookup and allows linking to a project
                // not yet saved.
                if (noticia.crm_TAB_Projetos == null)
                    projeto = new PesquisarProjetos(_db).Pesquisar(noticia.CodProjetos);
                else
                    projeto = noticia.crm_TAB_Projetos;

                if (noticia.TAB_Contatos == null)
                    contatos = _db.TAB_Contatos.Find(noticia.CodContatos);
                else
                    contatos = noticia.TAB_Contatos;

                noticiabd.CodProjetos = noticia.CodProjetos;
                noticiabd.crm_TAB_Projetos = projeto;
                noticiabd.CodContatos = noticia.CodContatos;
                noticiabd.TAB_Contatos = contatos;
                noticiabd.Descricao = noticia.Descricao;
                noticiabd.Texto = noticia.Texto;

                // The creation time is set only on insert, so edits keep the original timestamp.
                if(!noticia.Edit)
                    noticiabd.DataCriacao = DateTime.Now;

                noticiabd.Validar(TipoValidacao, _db);

                if (noticia.Edit)
                    _db.Entry(noticiabd).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.crm_TAB_ProjetosNoticias.Add(noticiabd);

                if (PersisteEntidade)
                    _db.SaveChanges();
                return noticiabd;
            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows with the same message, keeping the original as inner exception; other
                // exceptions pass through.
                throw new RegraDeNegocioException(ex.Message, ex);
            }

        }
    }
}
