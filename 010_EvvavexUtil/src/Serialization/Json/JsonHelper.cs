using System;
using System.Collections.Generic;
using System.Data;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Evvavex.Serialization.Json
{
    /// <summary>
    /// JSON text to objects and back, over Newtonsoft.Json, as the integrations exchange it with
    /// the APIs they call.
    /// </summary>
    public static class JsonHelper
    {
        public static string SerializeObject(this object objeto)
        {
            return JsonConvert.SerializeObject(objeto);
        }

        /// <summary>
        /// With NullValueHandling.Ignore, null properties are left out of the text.
        /// </summary>
        public static string SerializeObject(this object objeto, NullValueHandling nullValueHandling)
        {
            return JsonConvert.SerializeObject(objeto, new JsonSerializerSettings { NullValueHandling = nullValueHandling });
        }

        public static T DeserializeObject<T>(this string json)
        {
            return JsonConvert.DeserializeObject<T>(json);
        }

        /// <summary>
        /// A part of an answer already read (a JToken, as a dynamic property gives it) or its
        /// text, read as T; null gives T's default.
        /// </summary>
        public static T DeserializeObject<T>(object objeto)
        {
            if (objeto == null)
                return default(T);
            if (objeto is JToken token)
                return token.ToObject<T>();
            return JsonConvert.DeserializeObject<T>(Convert.ToString(objeto));
        }

        /// <summary>
        /// A JSON array read as a list; an empty text gives an empty list.
        /// </summary>
        public static List<T> DeserializeObjectList<T>(string json)
        {
            if (string.IsNullOrWhiteSpace(json))
                return new List<T>();
            return JsonConvert.DeserializeObject<List<T>>(json) ?? new List<T>();
        }

        /// <summary>
        /// The rows as an array of objects, one property per column.
        /// </summary>
        public static string SerializeDataTable(DataTable dataTable)
        {
            return JsonConvert.SerializeObject(dataTable);
        }
    }
}
