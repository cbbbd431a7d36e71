/*
 * Declares an internal class whose only member is an empty constructor.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos
{
    internal class ExcluirRegrasEnvioDocumentos
    {
        public ExcluirRegrasEnvioDocumentos()
        {

        }
    }
}
