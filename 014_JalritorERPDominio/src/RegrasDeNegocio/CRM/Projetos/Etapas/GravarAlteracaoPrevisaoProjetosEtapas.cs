/*
 * Records a change to a project stage's forecast date and applies it. A new history row is filled
 * from AlteracaoPrevisao with the current time, validated for insert and added. The stage's
 * DataPrevisao is then set to the new date, and both changes are saved together when persistence
 * is requested.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Etapas
{
    public class GravarAlteracaoPrevisaoProjetosEtapas
    {
        private DataBaseEntities db;

        public GravarAlteracaoPrevisaoProjetosEtapas(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public crm_TAB_ProjetosEtapasAlteracoesPrevisao Gravar(AlteracaoPrevisao alteracaoPrevisao, bool persisteEntidade = true)
        {
            try
            {
                var entidade = new crm_TAB_ProjetosEtapasAlteracoesPrevisao();

                entidade.CodProjetosEtapas = alteracaoPrevisao.CodProjetosEtapas;
                entidade.CodUsuarios = alteracaoPrevisao.CodUsuarios;
                entidade.Motivo = alteracaoPrevisao.Motivo;
                // The change time comes from DateTime.Now, the local server clock, not from a
                // value the caller supplies.
                entidade.DataAlteracao = DateTime.Now;
                entidade.AntigaDataPrevisao = alteracaoPrevisao.AntigaDataPrevisao;
                entidade.NovaDataPrevisao = alteracaoPrevisao.NovaDataPrevisao;

                entidade.Validar(TipoDeValidacao.Incluir, db);

                db.crm_TAB_ProjetosEtapasAlteracoesPrevisao.Add(entidade);

                // The stage is looked up by the same code stored in the history row, so both
                // records refer to the same stage and are saved in one call.
                var projetoEtapa = db.crm_TAB_ProjetosEtapas.Find(alteracaoPrevisao.CodProjetosEtapas);
                projetoEtapa.DataPrevisao = alteracaoPrevisao.NovaDataPrevisao;

                db.Entry(projetoEtapa).State = EntityState.Modified;

                if (persisteEntidade)
                    db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
