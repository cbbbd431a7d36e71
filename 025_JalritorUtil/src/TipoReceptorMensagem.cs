/*
 * Who receives a message: a customer or a user.
 */
namespace Jalritor.Util
{
    public enum TipoReceptorMensagem
    {
        Cliente = 1,
        Usuario = 2
    }
}
