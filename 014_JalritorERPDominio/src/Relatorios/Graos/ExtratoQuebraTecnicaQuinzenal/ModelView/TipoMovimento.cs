/*
 * Movement kinds of the fortnightly technical-loss statement, including fortnightly storage fee
 * entries.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal.ModelView
{
    public enum TipoMovimento
    {
        Romaneio = 1,
        NotaFiscal = 2,
        TaxaArmazenagemQuinzenal = 3,
        TaxaArmazenagemQuebraTecnicaQuinzenal = 4
    }


}
