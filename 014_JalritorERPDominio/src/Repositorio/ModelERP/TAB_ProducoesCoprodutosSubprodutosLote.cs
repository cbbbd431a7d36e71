/*
 * Holds one lot of a production output, with its code, quantity, and manufacture and expiry dates.
 * It links back to its parent through CodProducoesCoprodutosSubprodutos and the navigation
 * property.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.ComponentModel.DataAnnotations.Schema;
    
    
    public class TAB_ProducoesCoprodutosSubprodutosLote
    {

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public Nullable<int> CodProducoesCoprodutosSubprodutos { get; set; }
        public string Lote { get; set; }
        public Nullable<decimal> Quantidade { get; set; }
        public Nullable<System.DateTime> Fabricacao { get; set; }
        public Nullable<System.DateTime> Validade { get; set; }
    
        public virtual TAB_ProducoesCoprodutosSubprodutos TAB_ProducoesCoprodutosSubprodutos { get; set; }
    }
}
