/*
 * Holds a Quantidade for each company, CodVendedores, product and AnoMes combination.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_VendasMensal
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodVendedores { get; set; }
        /// <summary>
        /// A string, not a date, so any comparison on it is textual.
        /// </summary>
        public string AnoMes { get; set; }
        public int CodProdutos { get; set; }
        public decimal Quantidade { get; set; }
    }
}
