/*
 * Validates XmlDocuments against XSDs held as strings in the Rec_XSD_MDFe resources. Each public
 * method builds a fresh XmlReaderSettings, adds its own set of schemas and compiles them, then
 * passes control to Validar. Validar re-reads the document through a validating reader, so any
 * schema violation surfaces as an exception. Nothing is returned.
 */
namespace Jalritor.MDF_e.UtilMDFe
{
    using System.IO;
    using System.Net;
    using System.Xml;
    using System.Xml.Serialization;
    using Jalritor.MDF_e.Schemas;

    /// <summary>
    /// Classe de validação do Xml
    /// </summary>
    public static class ValidarXml
    {
        /// <summary>
        /// Método responsável pela validação do xml de envio.
        /// </summary>
        /// <param name="xmlDoc"></param>
        public static void ValidarXMLEnvio(XmlDocument xmlDoc)
        {

            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader reader;

            reader = XmlReader.Create(new StringReader(Rec_XSD_MDFe.mdfe_v3_00));
            // The first schema is registered under the MDF-e namespace; the others pass null, so
            // each takes its namespace from its own targetNamespace.
            settings.Schemas.Add("http://www.portalfiscal.inf.br/mdfe", reader);

            reader = XmlReader.Create(new StringReader(Rec_XSD_MDFe.mdfeTiposBasico_v3_00));
            settings.Schemas.Add(null, reader);

            reader = XmlReader.Create(new StringReader(Rec_XSD_MDFe.xmldsig_core_schema_v1_01));
            settings.Schemas.Add(null, reader);

            reader = XmlReader.Create(new StringReader(Rec_XSD_MDFe.tiposGeralMDFe_v3_00));
            settings.Schemas.Add(null, reader);

            // Compiling resolves references across the added schemas, so a type defined in none of
            // them fails here, before the document is read.
            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }

        /// <summary>
        /// Método responsável pela validação do xml do modal rodoviário que tem algumas diferenças.
        /// </summary>
        /// <param name="xmlDoc"></param>
        public static void ValidarXMLModalRodoviario(XmlDocument xmlDoc)
        {
            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader reader;

            reader = XmlReader.Create(new StringReader(Rec_XSD_MDFe.mdfeModalRodoviario_v3_00));
            settings.Schemas.Add("http://www.portalfiscal.inf.br/mdfe", reader);

            reader = XmlReader.Create(new StringReader(Rec_XSD_MDFe.tiposGeralMDFe_v3_00));
            settings.Schemas.Add(null, reader);

            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }

        private static void Validar(XmlDocument xmlDoc, XmlReaderSettings settings)
        {
            // Set before Save so the copy being validated keeps the document's whitespace.
            xmlDoc.PreserveWhitespace = true;

            MemoryStream ms = new MemoryStream();

            XmlUrlResolver logicaResolverXml = new XmlUrlResolver();

            logicaResolverXml.Credentials = CredentialCache.DefaultCredentials;

            // The reader uses this resolver, with the current user's default credentials, for any
            // external reference it resolves.
            settings.XmlResolver = logicaResolverXml;

            settings.ValidationType = ValidationType.Schema;

            try
            {
                xmlDoc.Save(ms);
                ms.Flush();
                // Rewinds so the validating reader starts at the first byte written by Save.
                ms.Position = 0;

                var reader = XmlReader.Create(ms, settings);

                xmlDoc = new XmlDocument();
                // Loading through the validating reader is what runs validation. The new document
                // is discarded, and the caller's document is changed only by PreserveWhitespace.
                xmlDoc.Load(reader);


            }
            catch (System.Exception ex)
            {
                // Only the message is kept; the original exception type and stack trace are not
                // carried into the new exception.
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
