/*
 * Entity for one option item of a report filter parameter, carrying its own validation.
 * Validar(tipo, db) stores the type and context in inherited fields and then calls the inherited
 * Validar. The insert and update hooks normalize the parent code, check required and length rules,
 * and query for duplicates, adding every failure to _inconformidades instead of stopping at the
 * first. Cancel and delete run no checks.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.ComponentModel.DataAnnotations;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_GeradorRelatoriosFiltrosParametrosItens : EntidadeRN, IEntidade
    {
        public int Cod { get; set; }
        public int? CodGeradorRelatoriosFiltrosParametros { get; set; }
        public string Descricao { get; set; }
        public string Valor { get; set; }

        public virtual TAB_GeradorRelatoriosFiltrosParametros TAB_GeradorRelatoriosFiltrosParametros { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // Both must be set before Validar() because the duplicate check queries through _db.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            // Normalizing first means the duplicate query compares against null rather than 0.
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustaCampos()
        {
            // A parent code that converts to 0 is stored as null, leaving the item without a
            // parent.
            if (ConversorHelper.Int(CodGeradorRelatoriosFiltrosParametros) == 0)
                CodGeradorRelatoriosFiltrosParametros = null;
        }
        private void ValidarCampos()
        {
            // Limits are 20 characters for Valor and 50 for Descricao; a null Valor is allowed.
            if (Valor != null && Valor.Length > 20)
                _inconformidades.Add(new RegraInvalida("Valor não deve conter mais que 20 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametrosItens>(x => x.Valor)));

            // Whitespace-only text also counts as missing here.
            if (String.IsNullOrEmpty(Descricao) || String.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametrosItens>(x => x.Descricao)));
            if (Descricao != null && Descricao.Length > 50)
                _inconformidades.Add(new RegraInvalida("Descrição não deve conter mais que 50 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametrosItens>(x => x.Descricao)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Matches another row with the same Valor or Descricao under the same parent; c.Cod !=
            // Cod keeps an update from matching its own row.
            var queryAverificar = _db.TAB_GeradorRelatoriosFiltrosParametrosItens.Where(c => (c.Valor.Equals(Valor) || c.Descricao.Equals(Descricao)) && c.CodGeradorRelatoriosFiltrosParametros == CodGeradorRelatoriosFiltrosParametros && c.Cod != Cod);

            if (queryAverificar.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("Item já cadastrado com este valor ou descrição.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametrosItens>(x => x.Valor)));
                // The empty message only marks Descricao as a second field for the same duplicate
                // rule.
                _inconformidades.Add(new RegraInvalida(String.Empty, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametrosItens>(x => x.Descricao)));
            }
        }
    }
}
