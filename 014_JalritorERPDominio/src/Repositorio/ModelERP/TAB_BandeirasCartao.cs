/*
 * Defines a card brand record with its TEF and POS flags, settlement days, integrator, bank,
 * operator codes, and links to e-commerce payment forms, financial titles, advances and card
 * payment receipts. Validar stores the validation type and context and runs the inherited
 * Validar(), and it writes no audit entry. The insert and update hooks call AjustarCampos and
 * ValidarCampos, but both are empty, so no field is adjusted or rejected.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    #region using
    using System;
    using System.Collections.Generic;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    #endregion

    public class TAB_BandeirasCartao : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        #region Ajustes

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
        }

        #endregion

        /// <summary>
        /// The four navigation collections start as empty HashSets, so code can add to or count
        /// them on a new, unloaded instance without a null check.
        /// </summary>
        public TAB_BandeirasCartao()
        {
            this.TAB_EcommerceFormasPagamento = new HashSet<TAB_EcommerceFormasPagamento>();
            this.TAB_FinanceiroTitulos = new HashSet<TAB_FinanceiroTitulos>();
            this.TAB_FinanceiroAdiantamentosFormasPagamento = new HashSet<TAB_FinanceiroAdiantamentosFormasPagamento>();
            this.TAB_FinanceiroRecibosPagamentosCartao = new HashSet<TAB_FinanceiroRecibosPagamentosCartao>();
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }
        public bool? UtilizaTEF { get; set; }
        public bool? UtilizaPOS { get; set; }
        /// <summary>
        /// Ativo is an Int32, not a bool, unlike the nullable bool flags around it.
        /// </summary>
        public Int32 Ativo { get; set; }
        public Nullable<int> DiasRecebimentoCredito { get; set; }
        public Nullable<int> DiasRecebimentoDebito { get; set; }
        public bool? ObrigarIDTransacaoCartao { get; set; }
        public byte? TipoTransacaoPermitida { get; set; }
        public Nullable<Util.TipoIntegrador> TipoIntegrador { get; set; }
        public Nullable<int> CodBancosVinculado { get; set; }
        public Nullable<int> CodClientes { get; set; }
        public string IdentificacaoTef { get; set; }
        public bool FormaPIX { get; set; }
        public string CodigoBandeira { get; set; }
        public string CodigoOperadora { get; set; }
        /// <summary>
        /// Nullable flags such as this one, UtilizaTEF and UtilizaPOS have three states, so code
        /// reading them must handle null as well as true and false.
        /// </summary>
        public Nullable<bool> NaoConsiderarDiasUteisGerarParcelas { get; set; }

        public virtual ICollection<TAB_EcommerceFormasPagamento> TAB_EcommerceFormasPagamento { get; set; }
        public virtual ICollection<TAB_FinanceiroTitulos> TAB_FinanceiroTitulos { get; set; }
        public virtual ICollection<TAB_FinanceiroAdiantamentosFormasPagamento> TAB_FinanceiroAdiantamentosFormasPagamento { get; set; }
        public virtual ICollection<TAB_FinanceiroRecibosPagamentosCartao> TAB_FinanceiroRecibosPagamentosCartao { get; set; }
    }
}
