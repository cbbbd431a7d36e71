/*
 * Two ISSQN places, implicitly 0 inside and 1 outside the municipality.
 */
namespace Jalritor.Impostos {
    public enum IncidenciaISSQN {
        Dentro_Municipio, Fora_Municipio
    }
}
