/*
 * Isento is 0, so unset PIS/COFINS switches read as Isento.
 */
namespace Jalritor.Impostos {
    public enum TipoPisCofins {
        Isento = 0,
        Tributado = 1,
    }
}
