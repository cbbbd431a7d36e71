/*
 * Delivery or store pickup; Entregar is 0, so it is the default.
 */
namespace Jalritor.Util
{
    public enum TipoEntrega
    {
        Entregar = 0,
        RetirarEstabelecimento = 1
    }
}
