/*
 * Validates CTe 4.00 XML documents against XSD schemas held as strings in Rec_XSD_CTe_4_00. Each
 * public method builds a schema set for one message kind: situation query, cancellation event, CTe
 * submission, CTe OS submission or service status. It registers the root schema under the
 * portalfiscal CTe namespace, adds the supporting schemas, then compiles the set. Validar then
 * passes the document through a validating reader. A schema violation therefore surfaces as an
 * exception that carries only the original message, and a valid document returns silently.
 */
using Jalritor.CT_e.Schemas.CTe_4_00;
using System.IO;
using System.Net;
using System.Xml;

namespace Jalritor.CT_e.UtilCTe
{
    public static class ValidarXml_4_00
    {
        /// <summary>
        /// Validação do XML de consulta
        /// </summary>
        /// <param name="xmlDoc">XML</param>
        public static void ValidarXMLConsultaSituacao(XmlDocument xmlDoc)
        {
            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.consSitCTe_v4_00));
            // Only the root schema is bound to the CTe namespace explicitly. Passing null for the
            // others makes each one use its own targetNamespace.
            settings.Schemas.Add("http://www.portalfiscal.inf.br/cte", rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.consSitCTeTiposBasico_v4_00));
            settings.Schemas.Add(null, rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.xmldsig_core_schema_v1_01));
            settings.Schemas.Add(null, rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.tiposGeralCTe_v4_00));
            settings.Schemas.Add(null, rd);

            // Compiling resolves the cross-references among the added schemas before any document
            // is read, so every schema the root relies on must be in this set.
            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }

        /// <summary>
        /// Validação do XML de cancelamento
        /// </summary>
        /// <param name="xmlDoc">XML</param>
        public static void ValidarXMLCancelamento(XmlDocument xmlDoc)
        {
            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.eventoCTe_v4_00));
            settings.Schemas.Add("http://www.portalfiscal.inf.br/cte", rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.xmldsig_core_schema_v1_01));
            settings.Schemas.Add(null, rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.tiposGeralCTe_v4_00));
            settings.Schemas.Add(null, rd);

            // The cancellation set adds the cancellation event body and the event base types on
            // top of the generic event schema.
            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.evCancCTe_v4_00));
            settings.Schemas.Add(null, rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.eventoCTeTiposBasico_v4_00));
            settings.Schemas.Add(null, rd);

            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }

        /// <summary>
        /// Validação do XML de envio
        /// </summary>
        /// <param name="xmlDoc">XML</param>
        public static void ValidarXMLEnvio(XmlDocument xmlDoc)
        {
            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.cte_v4_00));
            settings.Schemas.Add("http://www.portalfiscal.inf.br/cte", rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.cteTiposBasico_v4_00));
            settings.Schemas.Add(null, rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.xmldsig_core_schema_v1_01));
            settings.Schemas.Add(null, rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.tiposGeralCTe_v4_00));
            settings.Schemas.Add(null, rd);

            // Submission loads only the road modal schema; the OS variant below loads the road OS
            // modal schema in its place.
            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.cteModalRodoviario_v4_00));
            settings.Schemas.Add(null, rd);

            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }

        /// <summary>
        /// Validação do XML de envio
        /// </summary>
        /// <param name="xmlDoc">XML</param>
        public static void ValidarXMLEnvio_OS(XmlDocument xmlDoc)
        {
            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.cteOS_v4_00));
            settings.Schemas.Add("http://www.portalfiscal.inf.br/cte", rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.cteTiposBasico_v4_00));
            settings.Schemas.Add(null, rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.xmldsig_core_schema_v1_01));
            settings.Schemas.Add(null, rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.tiposGeralCTe_v4_00));
            settings.Schemas.Add(null, rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.cteModalRodoviarioOS_v4_00));
            settings.Schemas.Add(null, rd);

            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }

        /// <summary>
        /// Validação do XML de consulta status serviço
        /// </summary>
        /// <param name="xmlDoc">XML</param>
        public static void ValidarXMLStatusServico(XmlDocument xmlDoc)
        {
            XmlReaderSettings settings = new XmlReaderSettings();
            XmlReader rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.consStatServCTe_v4_00));
            settings.Schemas.Add("http://www.portalfiscal.inf.br/cte", rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.consStatServTiposBasico_v4_00));
            settings.Schemas.Add(null, rd);

            rd = XmlReader.Create(new StringReader(Rec_XSD_CTe_4_00.tiposGeralCTe_v4_00));
            settings.Schemas.Add(null, rd);

            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }

        private static void Validar(XmlDocument xmlDoc, XmlReaderSettings settings)
        {

            // Set before saving so the document is written as is rather than re-indented. This
            // also changes the caller's own instance.
            xmlDoc.PreserveWhitespace = true;
            MemoryStream ms = new MemoryStream();
            XmlUrlResolver resolver = new XmlUrlResolver();
            // When the reader resolves external URIs, the resolver supplies the process's default
            // network credentials.
            resolver.Credentials = CredentialCache.DefaultCredentials;
            settings.XmlResolver = resolver;
            settings.ValidationType = System.Xml.ValidationType.Schema;

            try
            {
                // The document is saved to memory and reread through the validating reader.
                // Loading a new XmlDocument makes the reader visit every node, and that is what
                // runs the validation. The reloaded copy stays local and is not returned.
                xmlDoc.Save(ms);
                ms.Flush();
                ms.Position = 0;
                XmlReader rd = XmlReader.Create(ms, settings);

                xmlDoc = new XmlDocument();
                xmlDoc.Load(rd);
            }
            catch (System.Exception ex)
            {
                // With no ValidationEventHandler set, the first schema error throws during Load.
                // It is rethrown here as a plain Exception holding only its message.
                throw new System.Exception(ex.Message);
            }
            finally
            {
                if (ms != null)
                {
                    ms.Close();
                    ms.Dispose();
                }
            }

        }

    }
}
