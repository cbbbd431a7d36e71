// Members of TAB_Empresas that the stock ledger's reprocessing (Produto/Estoque/EstoqueKardexReprocessar)
// reads to form the entries' cost; the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Empresas
    {
        /// <summary>Deducts the purchase's own ICMS from the cost of the products.</summary>
        public byte? DiminuirICMSProprioNotaFiscalEntradaCustoProdutos { get; set; }
        /// <summary>Deducts the purchase's PIS and COFINS from the cost of the products.</summary>
        public byte? DiminuirPisCofinsNotaFiscalEntradaCustoProdutos { get; set; }
        /// <summary>Deducts PIS and COFINS, at the company's rates, from the freight of the CT-e.</summary>
        public byte? DiminuirPisCofinsCTECustoProdutos { get; set; }
        /// <summary>Deducts the CT-e's ICMS from the cost of the products.</summary>
        public bool? DiminuirICMSCTECustoProdutos { get; set; }
        /// <summary>Leaves the IPI out of the cost of the products.</summary>
        public byte? NaoSomarIPICustoProduto { get; set; }
        /// <summary>Leaves the ICMS-ST out of the cost of the products.</summary>
        public bool? NaoSomarICMSSTCustoProduto { get; set; }
        /// <summary>Neither adds nor keeps the ICMS-ST in the cost: it is recorded as a deduction.</summary>
        public bool? NaoSomarDiminuirICMSSTCustoProduto { get; set; }
        /// <summary>Comma-separated NCM prefixes NaoSomarDiminuirICMSSTCustoProduto is limited to (empty: all).</summary>
        public string NCMsNaoSomarDiminuirICMSSTCustoProduto { get; set; }
    }
}
