using System.Collections.Generic;
using Newtonsoft.Json;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades
{
    /// <summary>
    /// The body of a Routes API computeRoutes request: origin, destination and the stops between,
    /// asking for the stops in the order that makes the shortest route.
    /// </summary>
    public class DadosTrajeto
    {
        public point origin { get; set; }
        public point destination { get; set; }
        public List<point> intermediates { get; set; } = new List<point>();
        public bool optimizeWaypointOrder { get; set; } = true;
    }

    /// <summary>
    /// A waypoint of the route: its location goes to the API; the city, description, address and
    /// position in the optimized order are the ERP's own and are not sent.
    /// </summary>
    public class point
    {
        public point()
        {
        }

        public point(decimal latitude, decimal longitude, string descricao)
        {
            location = new location { latLng = new latLng { latitude = latitude, longitude = longitude } };
            Descricao = descricao;
        }

        public location location { get; set; }

        [JsonIgnore]
        public int CodCidades { get; set; }
        [JsonIgnore]
        public string Descricao { get; set; }
        [JsonIgnore]
        public string EnderecoWayPoint { get; set; }
        [JsonIgnore]
        public int PosicaoOtimizada { get; set; }
    }

    public class location
    {
        public latLng latLng { get; set; }
    }

    public class latLng
    {
        public decimal latitude { get; set; }
        public decimal longitude { get; set; }
    }
}
