/*
 * Records a change to a project's forecast delivery date and applies the new date to the project
 * itself. The history row is built from the request, stamped with the current time and validated
 * for creation before it is added. The project is then loaded and marked modified with the new
 * date. Both changes go out in the same SaveChanges when persisteEntidade is true.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Previsao
{
    public class GravarAlteracaoPrevisao
    {
        private DataBaseEntities db;
        public GravarAlteracaoPrevisao(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }
        public crm_TAB_ProjetosAlteracoesPrevisao Gravar(AlteracaoPrevisao alteracaoPrevisao, bool persisteEntidade = true)
        {
            try
            {
                var alteracao = new crm_TAB_ProjetosAlteracoesPrevisao();
                alteracao.CodProjetos = alteracaoPrevisao.CodProjetos;
                alteracao.CodUsuarios = alteracaoPrevisao.CodUsuarios;
                alteracao.Motivo = alteracaoPrevisao.Motivo;
                // Local time from DateTime.Now, not UTC.
                alteracao.DataAlteracao = System.DateTime.Now;
                alteracao.AntigaDataPrevisao = alteracaoPrevisao.AntigaDataPrevisao;
                alteracao.NovaDataPrevisao = alteracaoPrevisao.NovaDataPrevisao;

                // Runs before Add, so a row that fails creation validation never enters the
                // context, and the project is not touched.
                alteracao.Validar(TipoDeValidacao.Criar, db);

                db.crm_TAB_ProjetosAlteracoesPrevisao.Add(alteracao);

               // Runs after the history row is added. With persisteEntidade false, both the row
               // and the project update wait for the caller's SaveChanges.
               var projetos = db.crm_TAB_Projetos.Find(alteracaoPrevisao.CodProjetos);
                projetos.DataPrevisaoEntrega = alteracaoPrevisao.NovaDataPrevisao;
                db.Entry(projetos).State = EntityState.Modified;

                if (persisteEntidade)
                    db.SaveChanges();

                return alteracao;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule exceptions are caught. They are rethrown as a new
                // RegraDeNegocioException with the same message and the original as inner
                // exception. Other exception types pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
