/*
 * Lists three tax regimes numbered 1 to 3, with none at 0.
 */
namespace Jalritor.Impostos {
    public enum CodigoRegimeTributario {
        SimplesNacional = 1,
        SimplesNacionalExcessoSublimiteDeReceitaBruta = 2,
        RegimeNormal = 3
    }
}
