/*
 * Defines a payment method with a description, an abbreviation, an active flag and its set of
 * payment forms. Validar sets the validation type and database context, runs the inherited
 * validation, and then writes an audit entry stamped with the current local time. Insert and
 * update require a description and an abbreviation and reject a description that another record
 * already uses. Cancel and delete add no checks. Failures are gathered in _inconformidades.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using Evvavex.Util;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Linq;
    using System.Linq.Expressions;

    public partial class TAB_MeiosPagamentos : EntidadeRN, IEntidade
	{
        public TAB_MeiosPagamentos()
        {
            // Starts with an empty set so the forms collection can be added to without a null
            // check.
            this.TAB_MeiosPagamentosFormas = new HashSet<TAB_MeiosPagamentosFormas>();
        }

		[DatabaseGenerated(DatabaseGeneratedOption.Identity)]
		public int Cod { get; set; }
		public string Descricao { get; set; }
		public bool Ativo { get; set; }
		public string Abreviatura { get; set; }
		
		public virtual ICollection<TAB_MeiosPagamentosFormas> TAB_MeiosPagamentosFormas { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();

            // The message says Excluiu for Auditoria.Acao.Excluiu and Gravou otherwise, followed
            // by the code and the time formatted as dd/MM/yyyy HH:mm:ss.
            new Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} [Meio de Pagamento: {this.Cod}, Data: {DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")}]", "MeiosPagamento", Cod.ToString(), string.Empty);
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            // The duplicate check runs after the field checks, so one call can report both a blank
            // and a repeated description.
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
        }

        private void ValidarCampos()
        {
            // IsNullOrWhiteSpace rejects a value of only spaces in the same way as a null or empty
            // one.
            if (string.IsNullOrWhiteSpace(this.Descricao)) _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MeiosPagamentos>(x => x.Descricao)));
            if (string.IsNullOrWhiteSpace(this.Abreviatura)) _inconformidades.Add(new RegraInvalida("Abreviatura não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MeiosPagamentos>(x => x.Abreviatura)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Rows with this entity's own Cod are left out, so on update a record that keeps its
            // description is not counted as its own duplicate. Any other row with an equal
            // Descricao counts.
            var qtdModelCadastrado = this._db.TAB_MeiosPagamentos.Where(c => c.Cod != this.Cod && c.Descricao.Equals(this.Descricao)).Count();
            if (qtdModelCadastrado > 0)
            {
                _inconformidades.Add(new RegraInvalida($"Meio de Pagamento {this.Descricao} já cadastrado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MeiosPagamentos>(x => x.Descricao)));
            }
        }
    }
}
