/*
 * Checks the JSON and XML serialization helpers on small sample types. It covers nulls omitted
 * from JSON, a list read back, a property filled through a nested path, and XML written with a
 * declaration and the namespace handling asserted below.
 */
using System.Collections.Generic;
using Evvavex.Serialization.Json;
using Evvavex.Serialization.Xml;
using Newtonsoft.Json;
using Xunit;

namespace Evvavex.Util.Tests
{
    public class Nota
    {
        public int Numero { get; set; }
        public string Serie { get; set; }
    }

    [System.Xml.Serialization.XmlRoot(Namespace = "http://exemplo/lote")]
    public class Lote
    {
        public int Numero { get; set; }
    }

    /// <summary>
    /// The converter lets the property name below act as a slash-separated path through nested
    /// objects; the last step keeps its dot as part of the key.
    /// </summary>
    [JsonConverter(typeof(JsonConverterHelper))]
    public class Evento
    {
        [JsonProperty(PropertyName = "resource/revision/fields/System.State")]
        public string Estado { get; set; }
    }

    public class SerializationTests
    {
        [Fact]
        public void JsonSemNulosEDeVolta()
        {
            string json = JsonHelper.SerializeObject(new Nota { Numero = 5 }, NullValueHandling.Ignore);
            // Serie is null and left out, and the output has no indentation.
            Assert.Equal("{\"Numero\":5}", json);
            Assert.Equal(5, JsonHelper.DeserializeObjectList<Nota>("[" + json + "]")[0].Numero);
        }

        [Fact]
        public void JsonPorCaminho()
        {
            var evento = JsonHelper.DeserializeObject<Evento>("{\"resource\":{\"revision\":{\"fields\":{\"System.State\":\"Done\"}}}}");
            Assert.Equal("Done", evento.Estado);
        }

        [Fact]
        public void XmlComDeclaracaoEDeVolta()
        {
            var xml = new Nota { Numero = 12, Serie = "1" }.Serialize();
            // The declaration is kept, and no xsi or xsd namespace attributes are added.
            Assert.Equal("<?xml version=\"1.0\" encoding=\"utf-8\"?><Nota><Numero>12</Numero><Serie>1</Serie></Nota>", xml.OuterXml);
            Assert.Equal("1", XmlHelper.Deserialize<Nota>(xml).Serie);
        }
    
        [Fact]
        public void XmlRaizComNamespaceSemPrefixo()
        {
            var xml = new Lote { Numero = 3 }.Serialize();
            Assert.Equal("Lote", xml.DocumentElement.Name);
            Assert.Equal("Numero", xml.DocumentElement.FirstChild.Name);
            // The root takes the XmlRoot namespace as a default namespace, so neither the root nor
            // its child gets a prefix.
            Assert.Equal("http://exemplo/lote", xml.DocumentElement.NamespaceURI);
        }
    }
}
