/*
 * Join row that links a production to an order item, with each side held as a nullable key plus a
 * virtual navigation property that Entity Framework can load lazily.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP{
    public partial class TAB_ProducoesPedidosItens
    {
        public TAB_ProducoesPedidosItens()
        {
        }
    
        public int Cod { get; set; }
        public Nullable<int> CodProducoes { get; set; }
        public Nullable<int> CodPedidosItens { get; set; }
    
        public virtual TAB_PedidosItens TAB_PedidosItens { get; set; }
        public virtual TAB_Producoes TAB_Producoes { get; set; }
    }
    
}
