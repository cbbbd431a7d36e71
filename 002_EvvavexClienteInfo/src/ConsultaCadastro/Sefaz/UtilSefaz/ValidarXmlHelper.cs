/*
 * Validates the SOAP envelope of a registration query against three embedded XSD schemas. The
 * first violation becomes an Exception with a readable message. The schemas are added to the
 * document's own schema set before Validate runs with no handler, so the first error throws.
 */
using Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.Schemas;
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.UtilSefaz
{
    internal class ValidarXmlHelper
    {
        private static void Validar(XmlDocument xmlDoc, List<SchemaXSD> schemasXsd)
        {
           
            try
            {
                // Cria um leitor de arquivos XML a partir de uma string
                XmlReader schemaReader;

                foreach (var schema in schemasXsd)
                {
                    schemaReader = XmlReader.Create(new StringReader(schema.Xsd));
                    // A null NameSpace lets the schema set take the target namespace declared
                    // inside that XSD.
                    xmlDoc.Schemas.Add(schema.NameSpace, schemaReader);
                }

                // Executa validação do arquivo xml
                xmlDoc.Validate(null);
            }
            // Caso encontre exceções na validação, lança uma exceção com a mensagem
            catch (System.Xml.Schema.XmlSchemaValidationException ex)
            {
                var nodeName = string.Empty;
                if (ex.SourceObject != null)
                {
                    var xmlNode = (XmlNode)ex.SourceObject;
                    nodeName = xmlNode.LocalName;
                }

                var errorString = string.Empty;

                if (nodeName == string.Empty)
                    errorString = ex.Message;
                else
                {
                    // The message keeps the text starting two characters past the first hyphen, so
                    // "abc - detail" gives "detail". With no hyphen, IndexOf is -1, and only the
                    // first character is dropped.
                    errorString = string.Format("A informação: [{0}] possui valor inválido. </br> {1}",
                        nodeName,
                        ex.Message.Substring(ex.Message.IndexOf("-") + 2));
                }
                throw new Exception(errorString);
            }
        }

        public static void ValidarXMLConsultaCadastro(XmlDocument xmlDoc)
        {
            // formar lista com arquivos XSD que serão usados para validar o XML
            var schemasXsd = new List<SchemaXSD>
                {
                    new SchemaXSD {
                        NameSpace = "http://www.portalfiscal.inf.br/nfe",
                        Xsd = Rec_XSD.consCad_v2_00
                    },
                    new SchemaXSD {
                        NameSpace = null,
                        Xsd = Rec_XSD.leiauteConsultaCadastro_v2_00
                    },
                    new SchemaXSD {
                        NameSpace = null,
                        Xsd = Rec_XSD.tiposBasico_v1_03
                    }
            };
            Validar(xmlDoc, schemasXsd);
        }

        private class SchemaXSD
        {
            public string NameSpace { get; set; }
            public string Xsd { get; set; }
        }
    }
}
