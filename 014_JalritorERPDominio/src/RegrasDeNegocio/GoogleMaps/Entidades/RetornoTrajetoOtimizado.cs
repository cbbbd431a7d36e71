using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades
{
    /// <summary>
    /// The Routes API's answer: per route, the order in which the intermediate stops are visited
    /// (indexes into the request's intermediates).
    /// </summary>
    public class RetornoTrajetoOtimizado
    {
        public List<route> routes { get; set; } = new List<route>();
    }

    public class route
    {
        public List<int> optimizedIntermediateWaypointIndex { get; set; } = new List<int>();
    }
}
