/*
 * Holds one product line. Codes and labels are strings, cProd is an integer, and quantities and
 * amounts are unformatted decimals that start at zero, plus a bold flag.
 */
namespace Jalritor.NF_e.Danfe.ModelView
{
    public class MV_Danfe_Produtos
    {
        public string xProd { get; set; }
        public string NCM { get; set; }
        /// <summary>
        /// cProd is an int, so a code with letters or leading zeros cannot be stored here, and an
        /// unset code reads as 0.
        /// </summary>
        public int cProd { get; set; }
        public string SiglaAliquota { get; set; } 

        public string CST { get; set; }
        public string CFOP { get; set; }
        public string uCOM { get; set; }
        public decimal ProdQuantidadeItens { get; set; }
        public decimal ProdQuantidadeProdutosEmbalagem { get; set; }
        public string ProdUnidadeVendaEmbalagem { get; set; }
        public decimal ProdValorUnitario { get; set; }
        public decimal ProdValorTotalDesconto { get; set; }
        public decimal ProdValorTotal { get; set; }
        public decimal ProdBaseCalculoIcm { get; set; }
        public decimal ProdValorICM { get; set; }
        public decimal ProdValorICMST { get; set; }
        public decimal ValorPIS { get; set; }
        public decimal AliquotaIPI { get; set; }
        public decimal ProdValorIPI { get; set; }
        public string xProdMsgCrystal { get; set; }
        /// <summary>
        /// This is false by default, so an item shows plain unless the caller sets it.
        /// </summary>
        public bool MostrarItemNegrito { get; set; }
    }

}
