/*
 * Rule-side person type that adds Ambos, plus RegimeCliente with Ambos at 0.
 */
namespace Jalritor.Impostos {
    public enum TipoPessoaRegraICMS {
        Fisica, Juridica, Ambos
    }

    public enum RegimeCliente {
        Ambos = 0, SimplesNacional = 1, LucroPresumido = 2, LucroReal = 3, MEI = 4
    }
}
