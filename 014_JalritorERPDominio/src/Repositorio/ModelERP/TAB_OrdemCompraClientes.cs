/*
 * Holds per-supplier data for a purchase order: emails, freight and freight type, notes, payment
 * terms, delivery date and discount value. All keys and most values are nullable. Because
 * ValidarCampos is empty, no validation hook adds an issue.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_OrdemCompraClientes : EntidadeRN, IEntidade
    {
        #region Interface

        /// <summary>
        /// Stores the kind and the context for the inherited Validar().
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        #endregion

        #region Sobrescritas

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        #endregion Sobrescritas

        #region Métodos

        /// <summary>
        /// Empty, so insert and update accept any combination of values, including null keys.
        /// </summary>
        private void ValidarCampos()
        {
        }

        #endregion

        public int Cod { get; set; }
        public int? CodOrdemCompra { get; set; }
        public int? CodClientes { get; set; }
        /// <summary>
        /// Emails is a single string; its format is not checked here.
        /// </summary>
        public string Emails { get; set; }
        public decimal? Frete { get; set; }
        public string TipoFrete { get; set; }
        public string Observacoes { get; set; }
        public string CondicoesPagamento { get; set; }
        public DateTime? DataEntrega { get; set; }
        public decimal? ValorDesconto { get; set; }

        public virtual TAB_Clientes TAB_Clientes { get; set; }
    }
}
