/*
 * Validates report-generator files. Insert and update require a version code, a non-blank
 * description of at most 100 characters and file bytes. They also reject any change while the
 * owning version is Inativo or Producao. Insert alone allows only one file per version when the
 * report's purpose is TelaMenuExistente. Delete first marks the file's SQL links for removal on
 * the context, then refuses while message-sending configurations still point at the file, and
 * applies the same version-status rule.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_GeradorRelatoriosArquivos : EntidadeRN, IEntidade
    {
        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            base.Validar();
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            ValidaStatusVersao();
            ValidarDuplicado();
        }

        /// <summary>
        /// Update skips ValidarDuplicado, so the one-file-per-version limit is checked only when a
        /// file is added.
        /// </summary>
        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
            ValidaStatusVersao();
        }

        protected override void ValidarAoCancelar(){}

        protected override void ValidarAoExcluir()
        {
            // Marks the linked SQL-association rows for removal on _db before the checks below
            // run; whether anything is persisted is left to the caller's save.
            RemoveRegistrosEstrangeiros();

            // The null-conditional makes a null collection behave like an empty one, so only a
            // non-empty set of configurations blocks the delete.
            if (TAB_ConfiguradorEnvioMensagem?.Count > 0)
            {
                _inconformidades.Add(new RegraInvalida($"Não é possível excluir o arquivo pois existem configurações de envio de mensagem vinculadas a esse arquivo.",
                ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TemplatesMensagens>(x => x.Nome)));
            }

            ValidaStatusVersao();
        }

        private void ValidarCampos()
        {
            if (CodGeradorRelatoriosVersoes == 0) _inconformidades.Add(new RegraInvalida("Versão do Gerador de relatórios deve estar gravada para adicionar um arquivo.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosArquivos>(x => x.CodGeradorRelatoriosVersoes)));
            // IsNullOrWhiteSpace alone already covers null and empty, so both "" and "   " fail.
            // The length check below uses ?., so a null description produces only the "not
            // informed" message.
            if (string.IsNullOrEmpty(Descricao) || string.IsNullOrWhiteSpace(Descricao)) _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosArquivos>(x => x.Descricao)));
            if (Descricao?.Length > 100) _inconformidades.Add(new RegraInvalida("Descrição não deve conter mais que 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosArquivos>(x => x.Descricao)));
            if (ArquivoBytes == null) _inconformidades.Add(new RegraInvalida("Arquivo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosArquivos>(x => x.ArquivoBytes)));
        }

        private void RemoveRegistrosEstrangeiros()
        {
            if (this.TAB_GeradorRelatoriosArquivosSQLs != null)
                _db.TAB_GeradorRelatoriosArquivosSQLs.RemoveRange(this.TAB_GeradorRelatoriosArquivosSQLs);
        }

        private void ValidaStatusVersao()
        {
            // When no version row matches CodGeradorRelatoriosVersoes, the status is null and
            // neither comparison holds, so no error is added. The message is attached to the
            // "gridArquivos" element rather than to a property name.
            StatusVersaoGeradorRelatorios? status = _db.TAB_GeradorRelatoriosVersoes.FirstOrDefault(x => x.Cod == CodGeradorRelatoriosVersoes)?.Status;
            if (status == StatusVersaoGeradorRelatorios.Inativo || status == StatusVersaoGeradorRelatorios.Producao)
            {
                string comboStatus = status.RetornaDescricaoDoEnumerado(true);
                _inconformidades.Add(new RegraInvalida("Não é possível adicionar/alterar/remover arquivos a uma versão no status [" + comboStatus + "].", "gridArquivos"));
            }
        }

        private void ValidarDuplicado()
        {
            // A null anywhere in the version-to-report chain makes the comparison false and skips
            // the check. Because this runs only on insert, any stored file for the version means
            // the new one would be a second, for example one existing file plus this one gives
            // two.
            if (this.TAB_GeradorRelatoriosVersoes?.TAB_GeradorRelatorios?.Finalidade == GeradorRelatoriosFinalidade.TelaMenuExistente)
            {
                if (_db.TAB_GeradorRelatoriosArquivos.Any(x => x.CodGeradorRelatoriosVersoes == CodGeradorRelatoriosVersoes))
                    _inconformidades.Add(new RegraInvalida("Não é possível adcionar mais de um aquivo para relatórios com a finalidade 'Vincular com Tela/Menu Existente'", "gridArquivos"));
            }
        }
    }
}
