/*
 * Declares an internal class that has no members.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Mensagens
{
    internal class ExcluirMensagem
    {
    }
}
