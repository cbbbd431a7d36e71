/*
 * Entry kind: a standard entry or a transfer, numbered from 1.
 */
namespace Jalritor.Util
{
    public enum TipoLancamento
    {
        Padrao = 1,
        Transferencia = 2
    }
}
