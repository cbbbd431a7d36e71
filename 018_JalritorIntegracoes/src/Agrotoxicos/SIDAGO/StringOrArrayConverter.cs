using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.Agrotoxicos.SIDAGO
{
    /// <summary>
    /// The service answers its messages either as one string or as a list of strings; both are
    /// read into a list (a single string becomes a list of one, null stays null).
    /// </summary>
    public class StringOrArrayConverter : JsonConverter
    {
        public override bool CanConvert(Type objectType)
        {
            return objectType == typeof(List<string>);
        }

        public override object ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {
            JToken token = JToken.Load(reader);

            if (token.Type == JTokenType.Null)
                return null;

            if (token.Type == JTokenType.Array)
                return token.Select(item => item.Type == JTokenType.Null ? null : item.ToString()).ToList();

            return new List<string> { token.ToString() };
        }

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            serializer.Serialize(writer, value);
        }
    }
}
