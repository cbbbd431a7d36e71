/*
 * Validation for a purchase requisition with its product lines and attached files. Validar stores
 * the validation type and context, runs the inherited Validar(), then records an audit entry
 * tagged with the calling page. Insert and update run ValidarCampos over the header fields and
 * require at least one product line. Cancel requires a reason, and delete adds no rules. Problems
 * are collected in the inherited _inconformidades list rather than thrown.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
using System;
using System.Collections.Generic;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.NF_e.Entidade;
    using Jalritor.Util;
    
    public class TAB_RequisicoesCompras : EntidadeRN, IEntidade
    {
        /// <summary>
        /// pagina defaults to an empty string and is passed through to the audit record. The audit
        /// text says "Excluiu" only when auditoriaAcao is Excluiu, and "Gravou" otherwise.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, string pagina = "")
        {
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;
            this.Validar();

            new Auditoria(_db).Gravar(this.auditoriaAcao, string.Format("{0} Requisição de compra. [{1}]", this.auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", this.Cod.ToString()), "RequisicoesCompras", this.Cod.ToString(), pagina);
        }
        protected override void ValidarAoIncluir()
        {
            this.AjustarCampos();
            this.ValidarCampos();
        }
        protected override void ValidarAoAtualizar()
        {
            this.AjustarCampos();
            this.ValidarCampos();
        }
        /// <summary>
        /// Cancelling checks only that a reason is given; no other field rule applies.
        /// </summary>
        protected override void ValidarAoCancelar()
        {
            if (string.IsNullOrWhiteSpace(this.MotivoCancelamento))
                _inconformidades.Add(new RegraInvalida("É obrigatório informar o motivo para continuar com o cancelamento!", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesCompras>(x => x.MotivoCancelamento)));
        }
        protected override void ValidarAoExcluir()
        {
        }
        private void AjustarCampos()
        {
        }
        /// <summary>
        /// Each check appends on its own, so one call can report several problems. Because these
        /// properties are not nullable, zero and DateTime.MinValue stand for "not informed" on
        /// required keys and dates.
        /// </summary>
        private void ValidarCampos()
        {
            if (this.CodEmpresas == 0)
                _inconformidades.Add(new RegraInvalida("Empresa é obrigatória e não foi informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesCompras>(x => x.CodEmpresas)));

            if (this.DataRequisicao == DateTime.MinValue)
                _inconformidades.Add(new RegraInvalida("Data requisição é obrigatória e não foi informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesCompras>(x => x.DataRequisicao)));

            if (this.DataDesejada == DateTime.MinValue)
                _inconformidades.Add(new RegraInvalida("Data desejada é obrigatória e não foi informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesCompras>(x => x.DataDesejada)));

            if (this.CodFuncionarios == 0)
                _inconformidades.Add(new RegraInvalida("Requisitante é obrigatório e não foi informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesCompras>(x => x.CodFuncionarios)));

            // Nenhum is the value meaning no priority was chosen.
            if (this.Prioridade == RequisicoesComprasPrioridade.Nenhum)
                _inconformidades.Add(new RegraInvalida("Prioridade é obrigatória e não foi informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesCompras>(x => x.Prioridade)));

            if (this.CodCentrosCusto == 0)
                _inconformidades.Add(new RegraInvalida("Centro de custo é obrigatório e não foi informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesCompras>(x => x.CodCentrosCusto)));

            // The error is keyed to the grid name rather than a property, because it concerns the
            // product list. The empty HashSet set in the constructor keeps Count usable on a new
            // requisition.
            if (this.TAB_RequisicoesComprasProdutos.Count == 0)
                _inconformidades.Add(new RegraInvalida("Nenhum produto foi adicionado.", "gridProdutos"));

            // Every priority except Normal needs a justification, Nenhum included. A requisition
            // with Nenhum and no justification gets both this error and the priority error.
            if (this.Prioridade != RequisicoesComprasPrioridade.Normal && string.IsNullOrWhiteSpace(this.Justificativa))
                _inconformidades.Add(new RegraInvalida("É obrigatório informar uma justificativa se a prioridade for urgente ou crítico.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesCompras>(x => x.Justificativa)));

            // This length check is independent of the one above, so a 1001-character justification
            // fails even with Normal priority.
            if (this.Justificativa != null && this.Justificativa.Length > 1000)
                _inconformidades.Add(new RegraInvalida("Justificativa não deve conter mais que 1000 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesCompras>(x => x.Justificativa)));
        }

        public TAB_RequisicoesCompras()
        {
            // Both child collections start empty so that counting and adding work on a new
            // requisition.
            this.TAB_RequisicoesComprasProdutos = new HashSet<TAB_RequisicoesComprasProdutos>();
            this.TAB_RequisicoesComprasArquivos = new HashSet<TAB_RequisicoesComprasArquivos>();
        }

        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodFuncionarios { get; set; }
        public int CodCentrosCusto { get; set; }
        /// <summary>
        /// The sub cost center is optional and has no rule in ValidarCampos.
        /// </summary>
        public Nullable<int> CodSubCentrosCusto { get; set; }
        public string Justificativa { get; set; }
        public string MotivoCancelamento { get; set; }
        public RequisicoesComprasPrioridade Prioridade { get; set; }
        public RequisicoesComprasStatus Status { get; set; }
        public RequisicoesComprasSituacao Situacao { get; set; }
        public DateTime DataRequisicao { get; set; }
        public DateTime DataDesejada { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Funcionarios TAB_Funcionarios { get; set; }
        public virtual TAB_CentrosCusto TAB_CentrosCusto { get; set; }
        public virtual TAB_SubCentrosCusto TAB_SubCentrosCusto { get; set; }
        public virtual ICollection<TAB_RequisicoesComprasProdutos> TAB_RequisicoesComprasProdutos { get; set; }
        public virtual ICollection<TAB_RequisicoesComprasArquivos> TAB_RequisicoesComprasArquivos { get; set; }
    }
}
