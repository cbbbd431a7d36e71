/*
 * Equipment record with business validation. The public Validar stores the validation kind and the
 * database context, runs the base validation, then writes an audit entry. Insert and update both
 * check that the description is present, not too long and unique. Delete is refused while the
 * equipment is referenced by an application-type link or a prescription recommendation, and cancel
 * checks nothing. Each failed rule is added to _inconformidades.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    public partial class agrotoxico_TAB_Equipamentos : Dominio.RegrasDeNegocio.EntidadeRN, IEntidade
    {
        /// <summary>
        /// _tipoDeValidacao and _db are set first because the checks below query _db.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar(); // valida regras

            // The text reads Excluiu only when auditoriaAcao is Excluiu, and Gravou otherwise. For
            // Cod 7 and description Bico it gives "Gravou Equipamento 7 [Bico]".
            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} Equipamento {1} [{2}]",
                auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                Cod, Descricao),
                "Equipamentos", Cod.ToString(), "");
        }

        /// <summary>
        /// Insert and update run the same checks, so a description must be non-blank, at most 200
        /// characters long and unique.
        /// </summary>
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

        /// <summary>
        /// Cancelling adds no rule.
        /// </summary>
        protected override void ValidarAoCancelar()
        {
        }

        /// <summary>
        /// Both checks run, so a delete blocked on both counts reports two messages, each with an
        /// empty field key.
        /// </summary>
        protected override void ValidarAoExcluir()
        {
            ValidaAssociacaoTiposAplicacao();
            ValidaAssociacaoReceita();
        }

        private void ValidarCampos()
        {
            // Length and blankness are checked separately. A null description adds only the blank
            // message, because the length check skips null, while 201 spaces add both messages.
            if (Descricao != null && Descricao.Length > 200)
                _inconformidades.Add(new RegraInvalida("Descrição não pode ser superior a 200 caracteres.",
                    "DescricaoEquipamento"));

            if (String.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Informe uma descrição para gravar o equipamento.",
                    "DescricaoEquipamento"));
        }

        /// <summary>
        /// Cod != Cod leaves out the row being validated, so an update that keeps its description
        /// does not flag itself; any other row with an equal description does.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            var query = _db.agrotoxico_TAB_Equipamentos 
                           .Where(equipamento => equipamento.Cod != Cod && 
                                                 equipamento.Descricao == Descricao);

            // Any number of matches adds a single rule, under the same field key as the
            // description checks.
            if (query.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(String.Format("Equipamento já criado."),
                    "DescricaoEquipamento"));
            }
        }

        /// <summary>
        /// Blocks deletion while any application-type link row points at this Cod.
        /// </summary>
        private void ValidaAssociacaoTiposAplicacao()
        {
            var query = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos
                           .Where(relacao => relacao.CodEquipamentos == Cod);

            if (query.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(String.Format(
                    "Não é possível excluir equipamento, já está associado a um Tipo de Aplicação."), ""));
            }
        }

        /// <summary>
        /// Same pattern for prescription recommendations that name this equipment.
        /// </summary>
        private void ValidaAssociacaoReceita()
        {
            var query = _db.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes
                           .Where(receita => receita.CodEquipamentos == Cod);

            if (query.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(String.Format(
                    "Não é possível excluir equipamento, já está associado a uma receita."), ""));
            }
        }

        /// <summary>
        /// The collections start empty, so related rows can be added without null checks.
        /// </summary>
        public agrotoxico_TAB_Equipamentos()
        {
            this.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes = new HashSet<agrotoxico_TAB_ReceitaAgronomicaRecomendacoes>();
            this.agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos = new HashSet<agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos>();
            this.TAB_PedidosItens = new HashSet<Repositorio.ModelERP.TAB_PedidosItens>();
            this.TAB_NotasItens = new HashSet<Repositorio.ModelERP.TAB_NotasItens>();
        }

        /// <summary>
        /// The database assigns Cod on insert.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public string Descricao { get; set; }

        public ICollection<ModelERP.TAB_NotasItens> TAB_NotasItens { get; set; }

        public ICollection<Repositorio.ModelERP.TAB_PedidosItens> TAB_PedidosItens { get; set; }
        public ICollection<agrotoxico_TAB_ReceitaAgronomicaRecomendacoes> agrotoxico_TAB_ReceitaAgronomicaRecomendacoes { get; set; }
        public ICollection<agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos> agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos { get; set; }
    }
}
