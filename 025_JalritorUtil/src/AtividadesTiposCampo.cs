/*
 * Three levels telling whether a field is optional, required or not requested.
 */
namespace Jalritor.Util
{
    public enum AtividadesTiposCampo
    {
        Opcional  = 0,
        Obrigatorio = 1,
        NaoSolicita = 2,
    }
}
