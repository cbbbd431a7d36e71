/*
 * Two person types; Fisica is the implicit 0 default.
 */
namespace Jalritor.Impostos {
    public enum TipoPessoa {
        Fisica, Juridica
    }
}
