/*
 * Holds a price for an order item from a client, with tax and discount values, a note, a related
 * order line key and an NCM code. Every validation hook is empty. Because the key is not generated
 * by the database, the code that creates a row has to assign Cod.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_OrdemCompraPrecos : EntidadeRN, IEntidade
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
        /// Empty, so no field, including NCM, is checked on insert or update.
        /// </summary>
        private void ValidarCampos()
        {
        }

        #endregion

        /// <summary>
        /// DatabaseGeneratedOption.None tells Entity Framework that the database will not generate
        /// Cod. The value set in code is inserted as-is, so two new rows with the same Cod would
        /// collide on the key.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.None)]
        public int Cod { get; set; }
        public int? CodOrdemCompraItens { get; set; }
        public int? CodClientes { get; set; }
        public decimal? Preco { get; set; }
        public decimal? IPI { get; set; }
        public decimal? ICMS { get; set; }
        public decimal? ST { get; set; }
        public decimal? Desconto { get; set; }
        public decimal? DescontoUnitario { get; set; }
        public decimal? DiferencialAliquota { get; set; }
        public string Observacao { get; set; }
        /// <summary>
        /// A nullable reference to an order line, alongside the order item key.
        /// </summary>
        public int? CodPedidosItens { get; set; }
        public string NCM { get; set; }
    }
}
