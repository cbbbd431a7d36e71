/*
 * Validates and audits the mapping of a unit of measure to a code in an external integration,
 * where the code is text rather than a number. Validar stores the inherited kind and context, runs
 * the inherited Validar(), and afterwards records an Auditoria entry with the integration type's
 * description and the code. Inclusion and update set a blank Descricao to null and require a unit,
 * a non-Default type and a code. They also allow only one mapping per unit and integration type.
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
    public class agrotoxico_TAB_UnidadesMedidasIntegracoes : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // For example, code "KG" on save gives "Gravou Unidade Medida Agrotóxicos Integração
            // Estados [description - KG]", with Cod as the audited key.
            new Auditoria(_db).Gravar(
                auditoriaAcao,
                string.Format("{0} Unidade Medida Agrotóxicos Integração Estados [{1} - {2}]",
                    auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                    TipoIntegracao.RetornaDescricaoDoEnumerado(),
                    CodigoIntegracao),
                "Unidades Medidas Agrotóxicos Integração Estados",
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
            // Whitespace-only descriptions become null, so they are stored the same way as an
            // absent one.
            if (string.IsNullOrWhiteSpace(Descricao))
                Descricao = null;
        }

        private void ValidarCampos()
        {
            // A unit given only through the navigation object passes even while CodUnidadesMedidas
            // is still 0.
            if (CodUnidadesMedidas == 0 && agrotoxico_TAB_UnidadesMedidas == null)
                _inconformidades.Add(new RegraInvalida(
                    "Unidade de Medida não informada.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_UnidadesMedidasIntegracoes x) => x.CodUnidadesMedidas)));

            if (TipoIntegracao == TipoIntegracao.Default)
                _inconformidades.Add(new RegraInvalida(
                    "Tipo de Integração não informado.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_UnidadesMedidasIntegracoes x) => x.TipoIntegracao)));

            // Null, "" and the literal "0" count as missing. IsNullOrEmpty does not trim, so a
            // code made only of spaces passes this check, and "00" is also accepted.
            if (string.IsNullOrEmpty(CodigoIntegracao) || CodigoIntegracao == "0")
                _inconformidades.Add(new RegraInvalida(
                    "Código Integração não informado.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_UnidadesMedidasIntegracoes x) => x.CodigoIntegracao)));
        }

        private void ValidarRegistroDuplicado()
        {
            // The duplicate key is unit plus integration type, so changing CodigoIntegracao does
            // not avoid the clash. Excluding the current Cod lets an update pass over its own row.
            // When the unit is given only by navigation, the query compares CodUnidadesMedidas as
            // it currently stands.
            var queryContrato = _db.agrotoxico_TAB_UnidadesMedidasIntegracoes
                .Where(integracoes =>
                    integracoes.Cod != Cod && integracoes.CodUnidadesMedidas == CodUnidadesMedidas &&
                    integracoes.TipoIntegracao == TipoIntegracao);

            if (queryContrato.Count() > 0)
            {
                // The error is reported on TipoIntegracao, the field that collides for a given
                // unit.
                _inconformidades.Add(new RegraInvalida($"Tipo de Integração já associado a Unidade de Medida.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_UnidadesMedidasIntegracoes x) => x.TipoIntegracao)));
            }
        }

        public agrotoxico_TAB_UnidadesMedidasIntegracoes()
        {
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodUnidadesMedidas { get; set; }
        public TipoIntegracao TipoIntegracao { get; set; }
        public string CodigoIntegracao { get; set; }
        public string Descricao { get; set; }

        public virtual agrotoxico_TAB_UnidadesMedidas agrotoxico_TAB_UnidadesMedidas { get; set; }
    }
}
