/*
 * Two FCP purposes numbered from 1, so 0 names neither.
 */
namespace Jalritor.Impostos {
    public enum FinalidadeTributacaoFCP {
        DIFAL = 1,
        ICMS_ICMSST = 2,

    }
}
