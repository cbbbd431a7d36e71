/*
 * Movement kinds listed in the technical-loss statement, numbered from 1.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnica.ModelView
{
    public enum TipoMovimento
    {
        Romaneio = 1,
        NotaFiscal = 2,
        TaxaArmazenagemQuebraTecnica = 3
    }
}
