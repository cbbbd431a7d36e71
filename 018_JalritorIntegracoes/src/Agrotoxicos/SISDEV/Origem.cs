/*
 * Same three values as the SIGEN enum, declared separately for this namespace.
 */
namespace Jalritor.Integracoes.Agrotoxicos.SISDEV
{
    internal enum Origem
    {
        None = 0,
        IntegrarReceita = 1,
        IntegrarNota = 2
    }
}
