/*
 * Entity row with optional links to a financial title and to a bank or cash record. Validar stores
 * the validation type and context and then runs the base validation. Only the insert path does
 * work here: it turns zero link codes into null.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_DespesasVexpenses : EntidadeRN, IEntidade
    {
        /// <summary>
        /// Stores the validation type and context in the inherited fields before calling the
        /// parameterless Validar, which runs with whatever these fields hold at that moment.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        /// <summary>
        /// Update, cancel and delete do nothing for this entity, so only an insert adjusts the link
        /// fields.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustarCampos()
        {
            // A code of 0 is treated as no link and becomes null, so the optional key is saved
            // empty instead of pointing at a row with Cod 0. For example, CodFinanceiroTitulos 0
            // becomes null while 15 is kept.
            if (this.CodFinanceiroTitulos == 0) this.CodFinanceiroTitulos = null;
            if (this.CodFinanceiroBancosCaixa == 0) this.CodFinanceiroBancosCaixa = null;
        }

        private void ValidarCampos()
        {
        }

        public int Cod { get; set; }
        public int? CodFinanceiroTitulos { get; set; }
        public int? CodFinanceiroBancosCaixa { get; set; }
        public int Numero { get; set; }
        public int CodFuncionarios { get; set; }
        public DateTime Data { get; set; }
        public int CodPlanoContas { get; set; }
        public decimal Valor { get; set; }
        public string Descricao { get; set; }
        public string Observacao { get; set; }
        public int CodCentroCustos { get; set; }
        public int CodFormaPagamento { get; set; }
        public string DescricaoFormaPagamento { get; set; }
        public string UrlImagem { get; set; }

        public virtual TAB_FinanceiroTitulos TAB_FinanceiroTitulos { get; set; }
        public virtual TAB_FinanceiroBancosCaixa TAB_FinanceiroBancosCaixa { get; set; }
    }
}
