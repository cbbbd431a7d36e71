/*
 * Checks a link between a pedido and a pré-venda before it is saved. Both keys must be non-zero,
 * and the pair may appear only once, not counting the row itself on update. Validar stores the
 * validation type and context and runs the inherited Validar(), and the insert and update hooks
 * run the same two checks.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_PedidosPreVenda : EntidadeRN, IEntidade
    {
        public int Cod { get; set; }
        public int CodPedidos { get; set; }
        public int CodPreVenda { get; set; }
        public virtual TAB_Pedidos TAB_Pedidos { get; set; }
        public virtual TAB_PreVenda TAB_PreVenda { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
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

        #region Métodos

        /// <summary>
        /// Only the key values are checked. A row with just the navigation objects set and both
        /// keys at 0 is reported as missing both.
        /// </summary>
        private void ValidarCampos()
        {
            if (CodPedidos == 0)
                _inconformidades.Add(new RegraInvalida("Pedido não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosPreVenda>(x => x.CodPedidos)));

            if (CodPreVenda == 0)
                _inconformidades.Add(new RegraInvalida("Pré-venda não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosPreVenda>(x => x.CodPreVenda)));
        }

        private void ValidarRegistroDuplicado()
        {
            // If a row exists with pedido 3, pré-venda 8 and Cod 1, a new row with 3 and 8 fails.
            // Updating Cod 1 itself passes, because c.Cod != Cod leaves it out.
            var regra = from c in _db.TAB_PedidosPreVenda
                        where
                            c.CodPedidos == CodPedidos && c.CodPreVenda == CodPreVenda && c.Cod != Cod
                        select c;

            if (regra.Count() > 0)
                _inconformidades.Add(new RegraInvalida("Relação pedido/pré-venda já cadastrada para este pedido e pré-venda.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosPreVenda>(x => x.Cod)));
        }

        #endregion
    }
}
