/*
 * Four methods each overwrite one text field of an activity: description, internal description,
 * analysis or solution. Each validates the activity with the integration origin and records a
 * history entry that holds only the new text of that field. A finished activity is left untouched,
 * and the method returns without error. The history writer gets the same context and is told not
 * to save, so the single SaveChanges at the end commits the activity change and its history row
 * together.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades
{
    public class AtualizarTextos
    {
        /// <summary>
        /// Shared with GravarAtividadesHistorico in every method, so both changes go into one save.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Origin passed to every Validar call here, so all four edits are validated as coming from
        /// the Azure DevOps integration.
        /// </summary>
        private const Origem _origem = Origem.IntegracaoAzureDevops;

        public AtualizarTextos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Replaces Descricao. Example: for an open activity, texto becomes its description and a
        /// history row is added with Descricao = texto and the other text fields null.
        /// </summary>
        public void AtualizarDescricao(Int32 codAtividades, Int32 codUsuarios, String texto)
        {
            var atividades = _db.crm_TAB_Atividades.Find(codAtividades);
            // A finished activity returns before any change, so no history entry is written
            // either.
            if (atividades.Finalizada == true)
                return;
            atividades.Descricao = texto;
            // Validation runs after the new text is assigned, so it checks the new value; if it
            // throws, nothing has been saved.
            atividades.Validar(Util.TipoDeValidacao.Criacao, _db, _origem);
            _db.Entry(atividades).State = System.Data.Entity.EntityState.Modified;

            // Only the changed field is filled and the rest stay null, which marks which text this
            // history entry records.
            var atividadesHistorico = new AtividadesHistorico()
            {
                CodAtividades = codAtividades,
                CodUsuarios = codUsuarios,
                Titulo = null,
                Descricao = texto,
                DescricaoInterna = null,
                Analise = null,
                Solucao = null
            };
            // False defers saving, so the history row is committed by the SaveChanges below
            // together with the activity.
            new GravarAtividadesHistorico(_db).Gravar(atividadesHistorico, false);

            _db.SaveChanges();
        }

        /// <summary>
        /// Same flow as AtualizarDescricao, applied to DescricaoInterna.
        /// </summary>
        public void AtualizarDescricaoInterna(Int32 codAtividades, Int32 codUsuarios, String texto)
        {
            var atividades = _db.crm_TAB_Atividades.Find(codAtividades);
            if (atividades.Finalizada == true)
                return;
            atividades.DescricaoInterna = texto;
            atividades.Validar(Util.TipoDeValidacao.Criacao, _db, _origem);
            _db.Entry(atividades).State = System.Data.Entity.EntityState.Modified;

            var atividadesHistorico = new AtividadesHistorico()
            {
                CodAtividades = codAtividades,
                CodUsuarios = codUsuarios,
                Titulo = null,
                Descricao = null,
                DescricaoInterna = texto,
                Analise = null,
                Solucao = null
            };
            new GravarAtividadesHistorico(_db).Gravar(atividadesHistorico, false);

            _db.SaveChanges();
        }

        /// <summary>
        /// Same flow as AtualizarDescricao, applied to Analise.
        /// </summary>
        public void AlterarAnalise(Int32 codAtividades, Int32 codUsuarios, String texto)
        {
            var atividades = _db.crm_TAB_Atividades.Find(codAtividades);
            if (atividades.Finalizada == true)
                return;
            atividades.Analise = texto;
            atividades.Validar(Util.TipoDeValidacao.Criacao, _db, _origem);
            _db.Entry(atividades).State = System.Data.Entity.EntityState.Modified;

            var atividadesHistorico = new AtividadesHistorico()
            {
                CodAtividades = codAtividades,
                CodUsuarios = codUsuarios,
                Titulo = null,
                Descricao = null,
                DescricaoInterna = null,
                Analise = texto,
                Solucao = null
            };
            new GravarAtividadesHistorico(_db).Gravar(atividadesHistorico, false);

            _db.SaveChanges();
        }

        /// <summary>
        /// Same flow as AtualizarDescricao, applied to Solucao.
        /// </summary>
        public void AlterarSolucao(Int32 codAtividades, Int32 codUsuarios, String texto)
        {
            var atividades = _db.crm_TAB_Atividades.Find(codAtividades);
            if (atividades.Finalizada == true)
                return;
            atividades.Solucao = texto;
            atividades.Validar(Util.TipoDeValidacao.Criacao, _db, _origem);
            _db.Entry(atividades).State = System.Data.Entity.EntityState.Modified;


            var atividadesHistorico = new AtividadesHistorico()
            {
                CodAtividades = codAtividades,
                CodUsuarios = codUsuarios,
                Titulo = null,
                Descricao = null,
                DescricaoInterna = null,
                Analise = null,
                Solucao = texto
            };
            new GravarAtividadesHistorico(_db).Gravar(atividadesHistorico, false);

            _db.SaveChanges();
        }
    }
}
