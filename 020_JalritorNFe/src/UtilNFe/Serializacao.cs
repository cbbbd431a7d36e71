using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NF_e.UtilNFe
{
	public class Serializacao
	{
		/// <summary>
		/// Método que serializa o Objeto recebido no XML
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="envNFe"></param>
		/// <param name="uri"></param>
		/// <returns></returns>
		public static XmlDocument Serializar<T>(T envNFe, string uri = "http://www.portalfiscal.inf.br/nfe")
		{
			XmlSerializer serializer = new XmlSerializer(typeof(T));

			MemoryStream memoryStream = new MemoryStream();
			StreamWriter streamWriter = new StreamWriter(memoryStream, Encoding.UTF8);

			XmlSerializerNamespaces emptyNamepsaces = new XmlSerializerNamespaces();
			// Registering the uri under an empty prefix writes it as the default namespace instead
			// of a generated prefix.
			emptyNamepsaces.Add("", uri);

			serializer.Serialize(memoryStream, envNFe, emptyNamepsaces);

			// Serialize leaves the stream at its end, so without rewinding, Load would find no
			// content.
			memoryStream.Position = 0;

			XmlDocument doc = new XmlDocument();
			doc.Load(memoryStream);
			memoryStream.Close();

			return doc;
		}

        /// <summary>
        /// Converte uma classe em um formato XML.
        /// </summary>
        /// <typeparam name="T">Tipo Generico da classe que esta sendo convertida.</typeparam>
        /// <param name="dados">Dados que serão convertidos para XML.</param>
        /// <returns>string</returns>
        public static string ClasseParaXML<T>(T dados)
		{
			try
			{
				XmlSerializer serializer = new XmlSerializer(typeof(T));

				StringWriter writer = new StringWriter();

				// A StringWriter is UTF-16, so the XML declaration in the result says utf-16.
				serializer.Serialize(writer, dados);

				string result = writer.ToString();

				writer.Close();

				return result;

			}
			catch (Exception ex)
			{
				// Failures come back as text starting with "Erro:" rather than as an exception.
				// Callers must check the result before treating it as XML.
				return "Erro: ao converter de classe para XML" + ex.Message.ToString();
			}
		}

        /// <summary>
        /// Método que converte a string XML para Tipagem.
        /// </summary>
        /// <typeparam name="T">Tipo de retorno da tipada.</typeparam>
        /// <param name="xml">XML que será convertido.</param>
        /// <returns>Instância tipada.</returns>
        public static T XMLParaClasse<T>(string xml)
		{
			try
			{
				TextReader textReader = new StringReader(xml);
                
                XmlSerializer deserializer = new XmlSerializer(typeof(T));

				T result = (T)deserializer.Deserialize(textReader);
				textReader.Close();
				return result;
			}
			catch (Exception)
			{
                // Any failure, including malformed XML, yields default(T), which is null for
                // reference types.
                return default(T);
			}
		}
	}
}
