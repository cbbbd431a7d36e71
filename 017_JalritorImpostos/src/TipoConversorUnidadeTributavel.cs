/*
 * Divisor is 0, so an unset converter field reads as Divisor.
 */
namespace Jalritor.Impostos {
    public enum TipoConversorUnidadeTributavel {
        Divisor = 0,
        Multiplicador = 1,
    }
}
