/*
 * Records an output of a production run, tied to a production, product and user, with quantity,
 * average cost and harvest year. Its collections hold its lot breakdown and TAB_Kardex rows.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations.Schema;
    
    public class TAB_ProducoesCoprodutosSubprodutos
    {
        /// <summary>
        /// Both collections start empty, so lots and TAB_Kardex rows can be attached to a new
        /// record before it is saved.
        /// </summary>
        public TAB_ProducoesCoprodutosSubprodutos()
        {
            this.TAB_ProducoesCoprodutosSubprodutosLote = new HashSet<TAB_ProducoesCoprodutosSubprodutosLote>();
            this.TAB_Kardex = new HashSet<TAB_Kardex>();
        }

        /// <summary>
        /// The database generates Cod on insert, so any value set here before saving is not the one
        /// stored.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public Nullable<int> CodProducoes { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<int> CodProdutos { get; set; }
        public Nullable<decimal> Quantidade { get; set; }
        public Nullable<decimal> CustoMedio { get; set; }
        public Nullable<int> Safra { get; set; }
    
        public virtual TAB_Producoes TAB_Producoes { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual ICollection<TAB_ProducoesCoprodutosSubprodutosLote> TAB_ProducoesCoprodutosSubprodutosLote { get; set; }
        public virtual ICollection<TAB_Kardex> TAB_Kardex { get; set; }
    }
}
