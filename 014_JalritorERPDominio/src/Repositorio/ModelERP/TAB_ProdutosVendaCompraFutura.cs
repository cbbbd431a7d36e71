/*
 * Tracks future sale or purchase quantities for one note item. It holds note, note item and
 * product codes, a byte Tipo, a text Situacao, and virtual navigation properties to the note, item
 * and product rows.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.ComponentModel.DataAnnotations;
    public class TAB_ProdutosVendaCompraFutura
    {
        [Key]
        public int Cod { get; set; }
        public Nullable<int> CodNotas { get; set; }
        public Nullable<int> CodNotasItens { get; set; }
        public Nullable<int> CodProdutos { get; set; }
        public Nullable<byte> Tipo { get; set; }
        /// <summary>
        /// QuantidadeFutura, DevolucaoFutura, RemessaFutura and DevolucaoRemessaFutura are stored
        /// separately, and no balance between them is computed here; any remaining amount must be
        /// derived by the code that reads these fields.
        /// </summary>
        public Nullable<decimal> QuantidadeFutura { get; set; }
        public Nullable<decimal> DevolucaoFutura { get; set; }
        public Nullable<decimal> RemessaFutura { get; set; }
        public Nullable<decimal> DevolucaoRemessaFutura { get; set; }
        public string Situacao { get; set; }
    
        public virtual TAB_Notas TAB_Notas { get; set; }
        public virtual TAB_NotasItens TAB_NotasItens { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
    }
}
