/*
 * Port role in foreign trade: where goods are shipped or where they arrive.
 */
namespace Jalritor.Util
{
    public enum TipoComexPorto
    {
        Embarque = 1,
        Chegada = 2
    }
}
