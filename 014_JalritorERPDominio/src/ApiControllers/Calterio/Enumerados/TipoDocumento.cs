/*
 * Lists three note kinds, numbered from 1, so a default 0 matches none.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Enumerados
{
    public enum TipoDocumento
    {
        NotaManual = 1,

        NotaModelo55 = 2,

        NotaModelo65 = 3
    }
}
