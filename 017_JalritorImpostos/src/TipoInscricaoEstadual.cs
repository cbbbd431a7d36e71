/*
 * Sem_IE is 0, the default; Ambos, value 2, covers both cases.
 */
namespace Jalritor.Impostos {
    public enum TipoInscricaoEstadual {
        Sem_IE, Com_IE, Ambos
    }
}
