/*
 * Validates the link between a report file and an SQL definition. Insert and update require both
 * codes to be positive, reject a second link for the same file/definition pair, and refuse changes
 * while the file's version is Inativo or Producao. Delete applies only the status rule. All errors
 * accumulate in _inconformidades.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using System;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_GeradorRelatoriosArquivosSQLs : EntidadeRN, IEntidade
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
            ValidarRegistroDuplicado();
            ValidarStatusVersao();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
            ValidarStatusVersao();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir()
        {
            ValidarStatusVersao();
        }

        private void ValidarCampos()
        {
            // Uses <= 0, so negative codes are rejected as well as zero.
            if (CodGeradorRelatoriosArquivos <= 0) _inconformidades.Add(new RegraInvalida("Arquivo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosArquivosSQLs>(x => x.CodGeradorRelatoriosArquivos)));
            if (CodGeradorRelatoriosSQLs <= 0) _inconformidades.Add(new RegraInvalida("Definição SQL não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosArquivosSQLs>(x => x.CodGeradorRelatoriosSQLs)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Excluding its own Cod lets an update keep the same pair without matching itself.
            var relat = _db.TAB_GeradorRelatoriosArquivosSQLs.Where(gras => gras.CodGeradorRelatoriosArquivos == CodGeradorRelatoriosArquivos && gras.CodGeradorRelatoriosSQLs == CodGeradorRelatoriosSQLs && gras.Cod != Cod);
            if (relat.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("Definição SQL já associado à este arquivo.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosArquivosSQLs>(x => x.CodGeradorRelatoriosSQLs)));
            }
        }

        private void ValidarStatusVersao()
        {
            var arquivo = _db.TAB_GeradorRelatoriosArquivos.FirstOrDefault(x => x.Cod == CodGeradorRelatoriosArquivos);
            // When the file code matches no row, the status rule is skipped; an unset code is
            // reported by ValidarCampos only when it is <= 0.
            if (arquivo == null) return;
            // The version is read through the file's navigation property instead of being queried
            // by code, and Status is taken here as a non-nullable value.
            StatusVersaoGeradorRelatorios status = arquivo.TAB_GeradorRelatoriosVersoes.Status;
            if (status == StatusVersaoGeradorRelatorios.Inativo || status == StatusVersaoGeradorRelatorios.Producao) 
            {
                string comboStatus = status.RetornaDescricaoDoEnumerado(true);
                _inconformidades.Add(new RegraInvalida("Não é possível associar/remover definições sql a uma versão no status [" + comboStatus + "].", "gridArquivosSQLs"));
            }
        }
    }
}
