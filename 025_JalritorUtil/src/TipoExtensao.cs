/*
 * File extension kinds, numbered 1 to 5, with no descriptions.
 */
namespace Jalritor.Util
{
    public enum TipoExtensao
    {
        CSV = 1,
        OFX = 2,
        HTML = 3,
        TXT = 4,
        RET = 5
    }
}
