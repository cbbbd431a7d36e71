/*
 * Validates an XmlDocument against XSD schemas held as strings in resource classes, and turns the
 * first schema violation into a plain Exception with a shorter message. Each public method builds
 * its own list of SchemaXSD entries and hands it to Validar. The list has one root entry with the
 * portal namespace, and the other entries have a null namespace. Validar loads every entry into
 * the document's own Schemas set and then validates the whole document. The methods differ only in
 * which resource strings they choose.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.Schema;
using System.Collections.Generic;
using Jalritor.NF_e.Schemas;
using Jalritor.NF_e.Entidade;
using Jalritor.Util;
using Jalritor.NF_e.UtilNFe;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.NF_e.UtilNFe
{
    public static class ValidarXml
    {
        /// <summary>
        /// Uses nfe_v4_00 as the root schema, together with the 4.00 layout, the 4.00 basic types
        /// and the XML signature schema.
        /// </summary>
        public static void ValidarXMLEnvio_4_00(XmlDocument xmlDoc)
        {

            var schemasXsd = new List<SchemaXSD>();

            // Only the root entry carries a namespace. The entries with null take their target
            // namespace from the schema text itself, which is what XmlSchemaSet.Add does when its
            // namespace argument is null.
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = "http://www.portalfiscal.inf.br/nfe",
                Xsd = Rec_XSD_NFe_4_00.nfe_v4_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.leiauteNFe_v4_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.tiposBasico_v4_00
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.xmldsig_core_schema_v1_01,
            });

            ValidarXml.Validar(xmlDoc, schemasXsd);
        }

        /// <summary>
        /// This is the same set as the sending method except for the root, which is
        /// consReciNFe_v4_00; the layout is still leiauteNFe_v4_00.
        /// </summary>
        public static void ValidarXMLConsultaRecibo_4_00(XmlDocument xmlDoc)
        {

            var schemasXsd = new List<SchemaXSD>();

            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = "http://www.portalfiscal.inf.br/nfe",
                Xsd = Rec_XSD_NFe_4_00.consReciNFe_v4_00
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.leiauteNFe_v4_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.tiposBasico_v4_00
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.xmldsig_core_schema_v1_01,
            });

            ValidarXml.Validar(xmlDoc, schemasXsd);

        }


        /// <summary>
        /// Pairs the situation query root with its own layout, leiauteConsSitNFe_v4_00, plus the
        /// 4.00 basic types and the signature schema.
        /// </summary>
        public static void ValidarXMLConsultaSituacao_4_00(XmlDocument xmlDoc)
        {
            var schemasXsd = new List<SchemaXSD>();

            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = "http://www.portalfiscal.inf.br/nfe",
                Xsd = Rec_XSD_NFe_4_00.consSitNFe_v4_00
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.leiauteConsSitNFe_v4_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.tiposBasico_v4_00
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.xmldsig_core_schema_v1_01,
            });

            ValidarXml.Validar(xmlDoc, schemasXsd);
        }

        /// <summary>
        /// Has no signature schema, and pairs the version 2.00 root and layout with
        /// tiposBasico_v1_03 instead of the 4.00 basic types.
        /// </summary>
        public static void ValidarXMLConsultaCadastro_4_00(XmlDocument xmlDoc)
        {
            var schemasXsd = new List<SchemaXSD>();

            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = "http://www.portalfiscal.inf.br/nfe",
                Xsd = Rec_XSD_NFe_4_00.consCad_v2_00
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.leiauteConsultaCadastro_v2_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.tiposBasico_v1_03
            });

            ValidarXml.Validar(xmlDoc, schemasXsd);
        }

        /// <summary>
        /// Combines the version 1.00 root and layout with tiposBasico_v1_03 and the signature
        /// schema, as the cancellation and correction letter methods below also do.
        /// </summary>
        public static void ValidarXMLConfirmacaoRecebimento_v4_00(XmlDocument xmlDoc)
        {

            var schemasXsd = new List<SchemaXSD>();

            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = "http://www.portalfiscal.inf.br/nfe",
                Xsd = Rec_XSD_NFe_4_00.confRecebto_v1_00
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.leiauteConfRecebto_v1_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.tiposBasico_v1_03
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.xmldsig_core_schema_v1_01,
            });

            ValidarXml.Validar(xmlDoc, schemasXsd);
        }

        /// <summary>
        /// Validates cancNFe_v2_00 and its layout against tiposBasico_v1_03 and the signature
        /// schema.
        /// </summary>
        public static void ValidarXMLCancelamento_4_00(XmlDocument xmlDoc)
        {

            var schemasXsd = new List<SchemaXSD>();

            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = "http://www.portalfiscal.inf.br/nfe",
                Xsd = Rec_XSD_NFe_4_00.cancNFe_v2_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.leiauteCancNFe_v2_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.tiposBasico_v1_03
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.xmldsig_core_schema_v1_01,
            });

            ValidarXml.Validar(xmlDoc, schemasXsd);
        }

        /// <summary>
        /// Has the same shape as the cancellation method, using the CCe_v1_00 root and layout.
        /// </summary>
        public static void ValidarXMLCartaCorrecao_4_00(XmlDocument xmlDoc)
        {
            var schemasXsd = new List<SchemaXSD>();

            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = "http://www.portalfiscal.inf.br/nfe",
                Xsd = Rec_XSD_NFe_4_00.CCe_v1_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.leiauteCCe_v1_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.tiposBasico_v1_03
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.xmldsig_core_schema_v1_01,
            });

            ValidarXml.Validar(xmlDoc, schemasXsd);
        }

        /// <summary>
        /// Loads three schemas only (the service status root, its layout and the 4.00 basic types)
        /// and no signature schema.
        /// </summary>
        public static void ValidarXMLStatusServico_4_00(XmlDocument xmlDoc)
        {
            var schemasXsd = new List<SchemaXSD>();

            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = "http://www.portalfiscal.inf.br/nfe",
                Xsd = Rec_XSD_NFe_4_00.consStatServ_v4_00
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.leiauteConsStatServ_v4_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.tiposBasico_v4_00
            });

            ValidarXml.Validar(xmlDoc, schemasXsd);
        }

        public static void ValidaXMLInutilizacaoNumeracao_4_00(XmlDocument xmlDoc)
        {
            var schemasXsd = new List<SchemaXSD>();

            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = "http://www.portalfiscal.inf.br/nfe",
                Xsd = Rec_XSD_NFe_4_00.inutNFe_v4_00
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.leiauteInutNFe_v4_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.tiposBasico_v4_00
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe_4_00.xmldsig_core_schema_v1_01,
            });

            ValidarXml.Validar(xmlDoc, schemasXsd);
        }

        /// <summary>
        /// Reads from Rec_XSD_NFe rather than Rec_XSD_NFe_4_00 and loads just two schemas: the
        /// distDFeInt root and its types schema.
        /// </summary>
        public static void ValidarXMLDownloadDFe(XmlDocument xmlDoc)
        {
            var schemasXsd = new List<SchemaXSD>();

            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = "http://www.portalfiscal.inf.br/nfe",
                Xsd = Rec_XSD_NFe.distDFeInt_v1_01
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe.tiposDistDFe_v1_01,
            });

            ValidarXml.Validar(xmlDoc, schemasXsd);
        }

        /// <summary>
        /// Schemas of the NF-e download request (Rec_XSD_NFe resources).
        /// </summary>
        public static void ValidarXMLDownload(XmlDocument xmlDoc)
        {
            // Loads three entries with no signature schema; tiposBasico_v1_03 supplies the basic
            // types.
            var schemasXsd = new List<SchemaXSD>();

            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = "http://www.portalfiscal.inf.br/nfe",
                Xsd = Rec_XSD_NFe.downloadNFe_v1_00
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe.leiauteDownloadNFe_v1_00,
            });
            schemasXsd.Add(new SchemaXSD
            {
                NameSpace = null,
                Xsd = Rec_XSD_NFe.tiposBasico_v1_03
            });

            ValidarXml.Validar(xmlDoc, schemasXsd);
        }

        /// <summary>
        /// Describes one schema to load. NameSpace is the target namespace passed to
        /// XmlSchemaSet.Add, or null to use the one declared in the XSD. Xsd is the full schema
        /// text, not a file path.
        /// </summary>
        private class SchemaXSD
        {
            public string NameSpace { get; set; }
            public string Xsd { get; set; }
        }

        /// <summary>
        /// Only XmlSchemaValidationException is caught. Other exceptions, such as those from XSD
        /// text that fails to load or compile, reach the caller unchanged.
        /// </summary>
        private static void Validar(XmlDocument xmlDoc, List<SchemaXSD> schemasXsd)
        {
            try
            {
                foreach (SchemaXSD s in schemasXsd)
                {
                    // Each XSD string is read through a StringReader, so no file is opened. The
                    // schemas go into xmlDoc's own Schemas set and stay there after this method
                    // returns.
                    var xsdReader = System.Xml.XmlReader.Create(new System.IO.StringReader(s.Xsd));
                    xmlDoc.Schemas.Add(s.NameSpace, xsdReader);
                }

                // With a null handler, validation throws on the first error instead of reporting
                // each one, so exactly one error reaches the catch block, and warnings are not
                // reported.
                xmlDoc.Validate(null);
            }
            catch (System.Xml.Schema.XmlSchemaValidationException ex)
            {
                string node = string.Empty;
                if (ex.SourceObject != null)
                {
                    // During XmlDocument.Validate the source object is the failing XmlNode, so the
                    // cast yields its local name (without prefix) for the message.
                    XmlNode n = (XmlNode)ex.SourceObject;
                    node = n.LocalName;
                }

                string erro = string.Empty;

                // When there is no source object, node stays empty and the raw validation message
                // is used unchanged.
                if (node == string.Empty)
                    erro = ex.Message;
                else
                {
                    // The trimmed text starts two past the first hyphen, so a hyphen at index 40
                    // gives start index 42, skipping the hyphen and the character after it. A
                    // message with no hyphen gives IndexOf -1 and start index 1.
                    erro = string.Format("A informação: [{0}] possui valor inválido. </br> {1}", node, TextoHelper.Substring(ex.Message, ex.Message.IndexOf("-") + 2));
                }
                // The new Exception carries only the text; the original exception and its line
                // information are not passed on.
                throw new Exception(erro);
            }
        }
    }
}
