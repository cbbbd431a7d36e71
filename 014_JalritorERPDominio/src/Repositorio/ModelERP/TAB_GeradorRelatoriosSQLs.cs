/*
 * Validates named SQL queries that belong to a report-generator version. Insert and update strip
 * accents from Nome first. They then require a version code, a non-blank name of at most 150
 * characters with no inner spaces, and a non-blank query. Data-changing keywords are blocked for
 * non-support users, a name already used in the same version is rejected, and changes are refused
 * while the version is Inativo or Producao. Delete marks the query's file links for removal and
 * applies the status rule.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using System;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_GeradorRelatoriosSQLs : EntidadeRN, IEntidade
    {
        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            base.Validar();
        }

        protected override void ValidarAoIncluir()
        {
            // AjustaCampos runs first, so the length, space and duplicate checks all see the
            // accent-free name.
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
            ValidaStatusVersao();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
            ValidaStatusVersao();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir()
        {
            RemoveRegistrosEstrangeiros();
            ValidaStatusVersao();
        }

        private void AjustaCampos()
        {
            // A null name stays null through ?., and ValidarCampos then reports it as not
            // informed.
            Nome = Nome?.RemoveAcentos();
        }

        private void ValidarCampos()
        {
            if (CodGeradorRelatoriosVersoes == 0) _inconformidades.Add(new RegraInvalida("Versão não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosSQLs>(x => x.CodGeradorRelatoriosVersoes)));
            if (string.IsNullOrEmpty(Nome) || string.IsNullOrWhiteSpace(Nome)) _inconformidades.Add(new RegraInvalida("Nome não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosSQLs>(x => x.Nome)));
            if (Nome?.Length > 150) _inconformidades.Add(new RegraInvalida("Nome não deve conter mais que 150 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosSQLs>(x => x.Nome)));
            // Trim drops the outer spaces before the test, so " Total " passes while "Total Geral"
            // fails; only inner spaces are rejected.
            if (Nome?.Trim().Contains(" ") == true) _inconformidades.Add(new RegraInvalida("Nome não deve conter espaços em branco entre as palavras.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosSQLs>(x => x.Nome)));
            if (string.IsNullOrEmpty(SQLConsulta) || string.IsNullOrWhiteSpace(SQLConsulta)) _inconformidades.Add(new RegraInvalida("Consulta SQL não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosSQLs>(x => x.SQLConsulta)));
            // The keyword rule applies only to users whose TipoDeUsuario is not Suporte; the
            // session user is read from the context, so _db must carry one.
            if (_db.SessionUser.TipoDeUsuario != Util.AppPortal.ValidarUsuarioSuporte.TipoDeUsuario.Suporte && SQLConsulta.ValidaOperacoesSQL(true))
                _inconformidades.Add(new RegraInvalida("Não é permitido utilizar as palavras Alter, Delete, Drop, Insert, Update e Truncate na consulta SQL.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosSQLs>(x => x.SQLConsulta)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Names are compared within a single version, so the same name may appear in different
            // versions; excluding Cod lets an update keep its own name.
            var relat = _db.TAB_GeradorRelatoriosSQLs.Where(c => c.Nome.Equals(Nome) && c.CodGeradorRelatoriosVersoes == CodGeradorRelatoriosVersoes && c.Cod != Cod);
            if (relat.Any())
            {
                _inconformidades.Add(new RegraInvalida("Definição SQL já cadastrada para este nome.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosSQLs>(x => x.Nome)));
            }
        }
        private void RemoveRegistrosEstrangeiros()
        {
            // On delete, the query's links to report files are marked for removal on _db before
            // the status check; saving them is left to the caller.
            if (this.TAB_GeradorRelatoriosArquivosSQLs != null)
                _db.TAB_GeradorRelatoriosArquivosSQLs.RemoveRange(this.TAB_GeradorRelatoriosArquivosSQLs);
        }

        private void ValidaStatusVersao()
        {
            // A version code with no matching row yields a null status, so no error is added.
            StatusVersaoGeradorRelatorios? status = _db.TAB_GeradorRelatoriosVersoes.FirstOrDefault(x => x.Cod == CodGeradorRelatoriosVersoes)?.Status;
            if (status == StatusVersaoGeradorRelatorios.Inativo || status == StatusVersaoGeradorRelatorios.Producao)
            {
                string comboStatus = status.RetornaDescricaoDoEnumerado(true);
                _inconformidades.Add(new RegraInvalida("Não é possível adicionar/alterar/remover definições sql a uma versão no status [" + comboStatus + "].", "gridDefinicoesSQLs"));
            }
        }
    }
}
