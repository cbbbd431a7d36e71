/*
 * Join record of two nullable keys, CodBandeirasCartao and CodEmpresas, with no navigation
 * properties.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_BandeirasCartaoEmpresas
    {
        public TAB_BandeirasCartaoEmpresas()
        {
        }

        public int Cod { get; set; }
        public int? CodBandeirasCartao { get; set; }
        public int? CodEmpresas { get; set; }
    }
}
