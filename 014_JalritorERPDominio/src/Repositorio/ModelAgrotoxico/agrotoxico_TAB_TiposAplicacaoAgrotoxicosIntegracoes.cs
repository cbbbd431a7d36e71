/*
 * Validates and audits the mapping of an application type to a code in an external integration.
 * The mapping is identified by TipoIntegracao and the integer CodigoIntegracao, with an optional
 * Descricao. Validar stores the inherited kind and database context, runs the inherited Validar(),
 * and writes an Auditoria entry only after that call returns. Inclusion and update normalise
 * Descricao and require an application type, a non-Default integration type and a non-zero code.
 * They also allow at most one mapping per application type and integration type.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;

using System.Linq.Expressions;

using Jalritor.ERP.Dominio.RegrasDeNegocio;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;

using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    public class agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // The audit text uses the enum value's description, as returned by
            // RetornaDescricaoDoEnumerado, together with the integration code. For example, code
            // 15 on any non-delete action gives "Gravou Tipo de Aplicação Integração Estados
            // [description - 15]".
            new Auditoria(_db).Gravar(
                auditoriaAcao,
                string.Format("{0} Tipo de Aplicação Integração Estados [{1} - {2}]",
                    auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                    TipoIntegracao.RetornaDescricaoDoEnumerado(),
                    CodigoIntegracao),
                "Tipo de Aplicação Integração Estados",
                Cod.ToString(),
                "",
                false);
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustarCampos()
        {
            // Blank descriptions are stored as null, so empty, whitespace and absent text all end
            // up the same way.
            if (string.IsNullOrWhiteSpace(Descricao))
                Descricao = null;
        }

        private void ValidarCampos()
        {
            // The application type counts as given if the key is non-zero or the navigation object
            // is attached. Only when both are absent is it an error.
            if (CodTiposAplicacaoAgrotoxicos == 0 && agrotoxico_TAB_TiposAplicacaoAgrotoxicos == null)
                _inconformidades.Add(new RegraInvalida(
                    "Tipo de Aplicação não informado.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes x) => x.CodTiposAplicacaoAgrotoxicos)));

            if (TipoIntegracao == TipoIntegracao.Default)
                _inconformidades.Add(new RegraInvalida(
                    "Tipo de Integração não informado.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes x) => x.TipoIntegracao)));

            // CodigoIntegracao is an int, so 0 is the only unset value checked. Negative codes
            // pass.
            if (CodigoIntegracao == 0)
                _inconformidades.Add(new RegraInvalida(
                    "Código Integração não informado.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes x) => x.CodigoIntegracao)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Uniqueness is per application type and integration type. A second mapping for the
            // same pair is rejected even with a different CodigoIntegracao, while the same code
            // under another integration type is allowed. Excluding the row's own Cod lets an
            // update save over itself.
            var queryContrato = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes
                .Where(integracoes =>
                    integracoes.Cod != Cod && integracoes.CodTiposAplicacaoAgrotoxicos == CodTiposAplicacaoAgrotoxicos &&
                    integracoes.TipoIntegracao == TipoIntegracao);

            if (queryContrato.Count() > 0)
            {
                // The error is attached to CodigoIntegracao, although the clash is on the
                // application type and integration type pair.
                _inconformidades.Add(new RegraInvalida($"Tipo de Integração já associado ao tipo de aplicação.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes i) => i.CodigoIntegracao)));
            }
        }

        public agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes()
        {
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodTiposAplicacaoAgrotoxicos { get; set; }
        public TipoIntegracao TipoIntegracao { get; set; }
        public int CodigoIntegracao { get; set; }
        public string Descricao { get; set; }

        public virtual agrotoxico_TAB_TiposAplicacaoAgrotoxicos agrotoxico_TAB_TiposAplicacaoAgrotoxicos { get; set; }
    }
}
