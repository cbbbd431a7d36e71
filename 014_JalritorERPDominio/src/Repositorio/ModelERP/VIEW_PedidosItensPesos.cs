/*
 * Plain settable record that holds nullable gross and net weights, keyed by CodEmpresas and
 * CodPedidosItens.
 */
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_PedidosItensPesos
    {
        public VIEW_PedidosItensPesos()
        {

        }

        public Nullable<decimal> PesoBruto { get; set; }

        public Nullable<decimal> PesoLiquido { get; set; }

        public int CodEmpresas { get; set; }

        public int CodPedidosItens { get; set; }

        /// <summary>
        /// This is nullable, so an item with no product code holds null instead of zero.
        /// </summary>
        public Nullable<int> CodProdutos { get; set; }
    }
}
