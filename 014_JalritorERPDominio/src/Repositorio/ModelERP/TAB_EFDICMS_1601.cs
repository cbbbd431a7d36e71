/*
 * Holds one EFD ICMS register 1601 entry for a company and year-month, with gross sales, service
 * and other totals and links to a paying client and an optional intermediary client. Validar
 * stores the validation type and database context in inherited fields, runs the inherited Validar,
 * and then writes an audit entry. On insert and update, fields are normalized before they are
 * checked, so the checks see zeros instead of nulls. Cancel and delete add no checks. Failed rules
 * are collected as RegraInvalida items in _inconformidades and are not thrown here.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using Evvavex.Util;
    using System;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Linq.Expressions;

    public partial class TAB_EFDICMS_1601 : EntidadeRN, IEntidade
	{
		[DatabaseGenerated(DatabaseGeneratedOption.Identity)]
		public int Cod { get; set; }
		public int CodEmpresas { get; set; }
		/// <summary>
		/// Year and month are held in one integer. ValidarCampos expects six digits with the month
		/// in the last two, such as 202407.
		/// </summary>
		public int AnoMes { get; set; }
		public int CodClientesPagamento { get; set; }
		public Nullable<int> CodClientesIntermediador { get; set; }
		public Nullable<decimal> ValorBrutoVendas { get; set; }
		public Nullable<decimal> ValorBrutoPrestacaoServico { get; set; }
		public Nullable<decimal> ValorTotalOutros { get; set; }
		
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		
		public virtual TAB_Clientes TAB_Clientes_Pagamento { get; set; }
		
		public virtual TAB_Clientes TAB_Clientes_Intermediador { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // Context must be set before this.Validar(), because the checks below read _db and the
            // inherited state.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            
            this.Validar();

            // Reached after this.Validar() returns. The message says Excluiu when auditoriaAcao is
            // Auditoria.Acao.Excluiu and Gravou otherwise, and it carries the key, the company and
            // the period.
            new Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} EFD ICMS Registro 1601 [Cod.:{Cod.ToString()} - Emp:{CodEmpresas.ToString()} Período(Ano Mês):{AnoMes.ToString()}]", "EFDICMS_1601", Cod.ToString());
        }

        protected override void ValidarAoIncluir()
        {
            // Adjustment runs first so that ValidarCampos sees a null intermediary and zero totals
            // instead of 0 codes and nulls.
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustaCampos()
        {
            // A zero intermediary means none, so it becomes null instead of pointing at client 0.
            if (this.CodClientesIntermediador == 0) this.CodClientesIntermediador = null;

            // Missing totals are set to 0, so a saved row always has numbers in all three amounts.
            if (this.ValorBrutoVendas == null) ValorBrutoVendas = 0;
            if (this.ValorBrutoPrestacaoServico == null) ValorBrutoPrestacaoServico = 0;
            if (this.ValorTotalOutros == null) ValorTotalOutros = 0;
        }

        /// <summary>
        /// Every failed rule adds a message tied to its property name, and later checks still run
        /// after an earlier one fails.
        /// </summary>
        private void ValidarCampos()
        {
            if (this.CodEmpresas == 0) _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDICMS_1601>(x => x.CodEmpresas)));

            if (this.CodClientesPagamento == 0) _inconformidades.Add(new RegraInvalida("Cliente Participante Pagamento não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDICMS_1601>(x => x.CodClientesPagamento)));

            if (AnoMes == 0) _inconformidades.Add(new RegraInvalida("Período (Mês Ano) não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDICMS_1601>(x => x.AnoMes)));
            // A positive value without exactly six digits is rejected. For example, 20247 (five
            // digits) gives "Período (Mês Ano) incorreto."
            if (AnoMes > 0 && AnoMes.ToString().Length != 6) _inconformidades.Add(new RegraInvalida("Período (Mês Ano) incorreto.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDICMS_1601>(x => x.AnoMes)));
            // For a six-digit value, the two characters from offset 4 are read as the month. For
            // example, 202413 yields 13, which is above 12, so "Mês inválido." is added.
            if (AnoMes.ToString().Length == 6 && ConversorHelper.Int(TextoHelper.Substring(AnoMes.ToString(), 4, 2)) > 12) _inconformidades.Add(new RegraInvalida("Mês inválido.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDICMS_1601>(x => x.AnoMes)));
        }
    }
}
