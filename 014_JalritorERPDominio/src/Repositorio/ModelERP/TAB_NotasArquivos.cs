/*
 * Holds a file attached to a fiscal note, with description, date, user and an Origem value. Saving
 * or deleting it also touches the parent note. Insert, update and delete each set the note's
 * DataControleSincronizacao to now and mark only that property as modified in _db. As a result,
 * the note's sync timestamp changes even though the note itself was not edited. Insert and update
 * then require description, file, date, user, and a note unless Origem is EntradaFornecedor. An
 * audit entry is written after validation.
 */
using System;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_NotasArquivos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;

            _db = db;

            Validar();

            #region Auditoria

            Auditoria auditoria = new Auditoria(_db);

            string descricao = "";

            if (auditoriaAcao == Auditoria.Acao.Excluiu) descricao = "Excluiu";
            else descricao = "Gravou";
            // Example: Descricao "xml" on note 15 gives "Gravou arquivo [xml] da nota [15]".
            descricao += " arquivo [" + this.Descricao + "] da nota [" + this.CodNotas.ToString() + "]";

            auditoria.Gravar(auditoriaAcao, descricao, "Arquivos Notas", this.Cod.ToString());

            #endregion Auditoria
        }
        #region Toda validação que o objeto deve fazer ao incluir ou atualizar
        protected override void ValidarAoIncluir()
        {
            AjustarCampos();

            ValidarCampos();

            VerificaRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();

            ValidarCampos();

            VerificaRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {
            // Deleting a file also bumps the parent note's sync timestamp, so the removal changes
            // the note's DataControleSincronizacao too.
            AtualizarDataControleSincronizacaoNota();

        }
        #endregion Toda validação que o objeto deve fazer ao incluir ou atualizar
        #region Ajusta Campos

        private void AjustarCampos()
        {
            // The note is touched before the field rules run, so it happens even when validation
            // then reports problems.
            AtualizarDataControleSincronizacaoNota();
        }

        #endregion Ajusta Campos


        #region Validar Campos
        private void ValidarCampos()
        {
            if (string.IsNullOrWhiteSpace(this.Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NotasArquivos>(x => x.Descricao)));

            if (string.IsNullOrWhiteSpace(this.Arquivo))
                _inconformidades.Add(new RegraInvalida("Arquivo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NotasArquivos>(x => x.Arquivo)));

            // DateTime.MinValue is the default of a non-nullable DateTime, so it stands for a date
            // that was never set.
            if (this.Data == DateTime.MinValue)
                _inconformidades.Add(new RegraInvalida("Data não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NotasArquivos>(x => x.Data)));

            // A note is needed either as a code or as a loaded navigation, except for
            // EntradaFornecedor files. CodNotas is nullable: a null value makes "<= 0" false, so
            // only a non-null 0 or negative code can trigger this rule.
            if (this.CodNotas <= 0 && this.TAB_Notas == null && this.Origem != OrigemArquivosNotas.EntradaFornecedor)
                _inconformidades.Add(new RegraInvalida("Código da nota não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NotasArquivos>(x => x.CodNotas)));

            // Either a positive user code or an attached TAB_Usuarios entity satisfies the rule.
            if (this.CodUsuarios <= 0 && this.TAB_Usuarios == null)
                _inconformidades.Add(new RegraInvalida("Código do usuário não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NotasArquivos>(x => x.CodUsuarios)));

        }
        #endregion Validar Campos

        private void AtualizarDataControleSincronizacaoNota()
        {
            // Skipped when the note is not loaded, or is new with Cod 0, so only an existing note
            // is touched.
            if (this.TAB_Notas != null)
            {
                if (this.TAB_Notas.Cod > 0)
                {
                    this.TAB_Notas.DataControleSincronizacao = DateTime.Now;
                    // Only DataControleSincronizacao is flagged as modified, so the save updates
                    // that column and leaves the note's other values unchanged.
                    _db.Entry(this.TAB_Notas).Property(x => x.DataControleSincronizacao).IsModified = true;
                }
            }
        }

        private void VerificaRegistroDuplicado()
        {

        }

        public int Cod { get; set; }
        public int? CodNotas { get; set; }
        public int CodUsuarios { get; set; }
        public string Descricao { get; set; }
        public string Arquivo { get; set; }
        public DateTime Data { get; set; }
        public OrigemArquivosNotas Origem { get; set; }

        public virtual TAB_Notas TAB_Notas { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
    }
}
