using Newtonsoft.Json;

namespace Jalritor.Util
{
    /// <summary>
    /// Objects to JSON text and back, as the integrations send and read the partner APIs' bodies.
    /// </summary>
    public static class SerializacaoHelper
    {
        public static string JsonSerialize(object objeto)
        {
            return JsonConvert.SerializeObject(objeto);
        }

        public static T JsonDeserialize<T>(string json)
        {
            return JsonConvert.DeserializeObject<T>(json);
        }
    }
}
