/*
 * Validates and audits a link between an equipment row and an agrochemical application type.
 * Validar stores the inherited validation kind and context, runs the inherited Validar(), and only
 * then writes an audit entry through Auditoria. As a result, the audit happens only if validation
 * returns without throwing. Inclusion and update check that both sides of the link are given and
 * that the same pair is not already stored under another Cod. Cancel and delete add no rules.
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
    public class agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // The verb in the description depends on the inherited auditoriaAcao: Excluiu gives
            // "Excluiu" and any other action gives "Gravou". For example, saving equipment 7 with
            // type 3 records "Gravou Equipamento em Tipo de Aplicação [Equipamento 7 - Tipo de
            // Aplicação 3]", with Cod passed as the audited key.
            new Auditoria(_db).Gravar(
                auditoriaAcao,
                string.Format("{0} Equipamento em Tipo de Aplicação [Equipamento {1} - Tipo de Aplicação {2}]",
                    auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                    CodEquipamentos,
                    CodTiposAplicacaoAgrotoxicos),
                "Equipamento Tipos de Aplicação",
                Cod.ToString(),
                "",
                false);
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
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
        }

        private void ValidarCampos()
        {
            // Keys at or below zero count as unset, so negative values are rejected as well as 0.
            if (CodEquipamentos <= 0)
                _inconformidades.Add(new RegraInvalida(
                    "Equipamento não selecionado.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos x) => x.CodEquipamentos)));

            // The type is accepted when the navigation object is attached or when the key is
            // positive. This lets the link be built against a type object whose key is not yet
            // assigned.
            if (agrotoxico_TAB_TiposAplicacaoAgrotoxicos == null && CodTiposAplicacaoAgrotoxicos <= 0)
                _inconformidades.Add(new RegraInvalida(
                    "Tipo de Aplicação não informado.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos x) => x.CodTiposAplicacaoAgrotoxicos)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Looks for another row with the same equipment and type pair. Excluding the current
            // Cod keeps an update from matching its own row. The filter compares
            // CodTiposAplicacaoAgrotoxicos, not the navigation object, so a link given only
            // through navigation is compared using whatever key value it currently holds.
            var queryContrato = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos
                .Where(equipamento =>
                    equipamento.Cod != Cod && equipamento.CodEquipamentos == CodEquipamentos && 
                    equipamento.CodTiposAplicacaoAgrotoxicos == CodTiposAplicacaoAgrotoxicos);

            // Count() evaluates the query against _db. Any match adds the error on
            // CodEquipamentos, for example Cod 5 already holding equipment 7 with type 3 while Cod
            // 9 is saved with the same pair.
            if (queryContrato.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida($"Equipamento já associado ao Tipo de Aplicação.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos x) => x.CodEquipamentos)));
            }
        }

        public agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos()
        {
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodEquipamentos { get; set; }
        public int CodTiposAplicacaoAgrotoxicos { get; set; }

        public virtual agrotoxico_TAB_Equipamentos agrotoxico_TAB_Equipamentos { get; set; }
        public virtual agrotoxico_TAB_TiposAplicacaoAgrotoxicos agrotoxico_TAB_TiposAplicacaoAgrotoxicos { get; set; }
    }
}
