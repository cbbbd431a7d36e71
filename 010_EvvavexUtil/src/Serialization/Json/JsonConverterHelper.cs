using System;
using System.Linq;
using System.Reflection;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Evvavex.Serialization.Json
{
    /// <summary>
    /// Reads a class whose JsonProperty names are paths into the JSON, separated by '/':
    /// "resource/revision/fields/System.State" takes the value of the "System.State" field under
    /// resource, then revision, then fields. A dot is part of a name, not a separator. A path that
    /// is missing leaves the property as it is. Writing uses the ordinary serializer.
    /// </summary>
    public class JsonConverterHelper : JsonConverter
    {
        public override bool CanConvert(Type objectType)
        {
            return objectType.GetCustomAttributes(typeof(JsonConverterAttribute), true)
                .OfType<JsonConverterAttribute>().Any(a => a.ConverterType == typeof(JsonConverterHelper));
        }

        public override bool CanWrite => false;

        public override object ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {
            if (reader.TokenType == JsonToken.Null)
                return null;

            JObject jObject = JObject.Load(reader);
            object objeto = existingValue ?? Activator.CreateInstance(objectType, true);

            foreach (PropertyInfo propriedade in objectType.GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(p => p.CanWrite))
            {
                if (propriedade.GetCustomAttributes(typeof(JsonIgnoreAttribute), true).Any())
                    continue;

                var atributo = propriedade.GetCustomAttributes(typeof(JsonPropertyAttribute), true).OfType<JsonPropertyAttribute>().FirstOrDefault();
                string caminho = atributo?.PropertyName ?? propriedade.Name;

                JToken token = jObject;
                foreach (string nome in caminho.Split('/'))
                {
                    token = (token as JObject)?.Properties().FirstOrDefault(p => string.Equals(p.Name, nome, StringComparison.OrdinalIgnoreCase))?.Value;
                    if (token == null)
                        break;
                }

                if (token != null && token.Type != JTokenType.Null)
                    propriedade.SetValue(objeto, token.ToObject(propriedade.PropertyType, serializer), null);
            }

            return objeto;
        }

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            throw new NotSupportedException();
        }
    }
}
