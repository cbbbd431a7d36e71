/*
 * Holds a PercentualTaxaAdministradora decimal for each company, card brand and Parcela number,
 * where Parcela is a byte in the range 0 to 255.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_BandeirasCartaoTaxasCredito
    {
        public TAB_BandeirasCartaoTaxasCredito()
        {
        }

        public int Cod { get; set; }
        public int CodBandeirasCartao { get; set; }
        public int CodEmpresas { get; set; }
        public byte Parcela { get; set; }
        public decimal PercentualTaxaAdministradora { get; set; }
    }
}
