namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // Fiscal columns of the product read by the sales tax calculation.
    public partial class TAB_Produtos
    {
        public string CEST { get; set; }
        /// <summary>Origin digit of the goods (0 national to 8).</summary>
        public byte? Origem { get; set; }
        /// <summary>PIS/COFINS taxation: 0 follows the operation type, 1 taxed on revenue, 2 rate per year, 3 with quota, 4 without incidence, 9 single-phase.</summary>
        public byte? PisCofins { get; set; }
        public string CSTPisSaida { get; set; }
        public string CSTCofinsSaida { get; set; }
        public bool? CalcularISSQN { get; set; }
    }
}
