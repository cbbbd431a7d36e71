/*
 * Pairs a list-view row index with a product code; the print and report models hold these in their
 * ProdutosCRM lists.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades
{
    public class MV_ProdutosCRMGridView
    {
        public int ListViewDataItemIndex { get; set; }
        public int CodProdutosCRM { get; set; }
    }
}
