/*
 * Checks an EFD-Reinf event document against its XML schema and throws if the document does not
 * conform. Each public method builds a fresh schema set holding one event's schema, taken from the
 * Rec_XSD string constants, plus the XML Signature core schema, then compiles the set. It then
 * hands the document and settings to Validar, which writes the document to memory and reads it
 * back through a validating reader. The methods return nothing; a valid document passes silently,
 * and the caller's document is not replaced.
 */
using System;
using System.Xml;
using System.Net;
using System.IO;
using System.Net.Security;
using static Jalritor.EFDReinf.Schemas.v2_01_02.Rec_XSD;

namespace Jalritor.EFDReinf.UtilReinf
{
    /// <summary>
    /// All members are static, and no state is shared between calls, so callers can invoke the
    /// validators independently.
    /// </summary>
    public class ValidarXml
    {
        /// <summary>
        /// Valida o xml de contribuinte
        /// </summary>
        /// <param name="xmlDoc">XML do Contribuinte</param>
        public static void ValidarXMLEnvioLoteContribuinte(XmlDocument xmlDoc)
        {
            // A new settings object per call keeps each event's schema set separate; no schema
            // from another event is ever present.
            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader reader = XmlReader.Create(new StringReader(R_1000_evtInfoContribuinte_v2_01_02_B));
            // The namespace given here must equal the one used by the event XML; elements in any
            // other namespace will not match this schema.
            settings.Schemas.Add(@"http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02", reader);

            reader = XmlReader.Create(new StringReader(xmldsig_core_schema));
            // A null namespace tells the schema set to use the targetNamespace declared inside the
            // signature schema text, so signature elements in the event can be validated.
            settings.Schemas.Add(null, reader);

            // Compiling here resolves references between the two schemas, so a malformed or
            // inconsistent schema fails now, before the document is read.
            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }

        /// <summary>
        /// Valida o xml de Remunerações de Trabalho Sem Vínculo de Emprego (Exceto para Entes Públicos)
        /// </summary>
        /// <param name="xmlDoc">XML de Remunerações de Trabalho Sem Vínculo</param>
        public static void ValidarXMLEnvioLoteTomador(XmlDocument xmlDoc)
        {
            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader reader = XmlReader.Create(new StringReader(R_2010_evtTomadorServicos_v2_01_02_B));
            settings.Schemas.Add(@"http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v2_01_02", reader);

            reader = XmlReader.Create(new StringReader(xmldsig_core_schema));
            settings.Schemas.Add(null, reader);

            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }


        /// <summary>
        /// Valida o xml de exclusao
        /// </summary>
        /// <param name="xmlDoc">XML de exclusao</param>
        public static void ValidarXMLEnvioLoteExclusao(XmlDocument xmlDoc)
        {
            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader reader = XmlReader.Create(new StringReader(R_9000_evtExclusao_v2_01_02_B));
            settings.Schemas.Add(@"http://www.reinf.esocial.gov.br/schemas/evtExclusao/v2_01_02", reader);

            reader = XmlReader.Create(new StringReader(xmldsig_core_schema));
            settings.Schemas.Add(null, reader);

            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }


        /// <summary>
        /// Valida o xml de Informações do Produtor Rural (Exceto para Entes Públicos)
        /// </summary>
        public static void ValidarXMLEnvioLoteProdutorRural(XmlDocument xmlDoc)
        {
            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader reader = XmlReader.Create(new StringReader(R_2050_evtInfoProdRural_v2_01_02_B));
            settings.Schemas.Add(@"http://www.reinf.esocial.gov.br/schemas/evtInfoProdRural/v2_01_02", reader);

            reader = XmlReader.Create(new StringReader(xmldsig_core_schema));
            settings.Schemas.Add(null, reader);

            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }

        /// <summary>
        /// Valida o xml da AquisicaoProdutorRural (Exceto para Entes Públicos)
        /// </summary>        
        public static void ValidarXMLEnvioLoteAquisicaoProdutorRural(XmlDocument xmlDoc)
        {
            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader reader = XmlReader.Create(new StringReader(R_2055_evt2055AquisicaoProdRural_v2_01_02_B));
            // Same steps as the other validators; only the embedded schema and its namespace
            // differ, here the R-2055 acquisition event.
            settings.Schemas.Add(@"http://www.reinf.esocial.gov.br/schemas/evt2055AquisicaoProdRural/v2_01_02", reader);

            reader = XmlReader.Create(new StringReader(xmldsig_core_schema));
            settings.Schemas.Add(null, reader);

            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }

        /// <summary>
        /// Valida o xml de Pagamentos a Beneficiários PJ (Exceto para Entes Públicos)
        /// </summary>        
        public static void ValidarXMLEnvioLotePagamentoBeneficiarioPJ(XmlDocument xmlDoc)
        {
            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader reader = XmlReader.Create(new StringReader(R_4020_evt4020PagtoBeneficiarioPJ_v2_01_02_B));
            settings.Schemas.Add(@"http://www.reinf.esocial.gov.br/schemas/evt4020PagtoBeneficiarioPJ/v2_01_02", reader);

            reader = XmlReader.Create(new StringReader(xmldsig_core_schema));
            settings.Schemas.Add(null, reader);

            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }
        /// <summary>
        /// Valida o xml de Fechamento
        /// </summary>
        /// <param name="xmlDoc">XML de Fechamento</param>
        public static void ValidarXMLEnvioLoteFechamento(XmlDocument xmlDoc)
        {
            XmlReaderSettings settings = new XmlReaderSettings();

            XmlReader reader = XmlReader.Create(new StringReader(R_2099_evtFechamento_v2_01_02_B));
            settings.Schemas.Add(@"http://www.reinf.esocial.gov.br/schemas/evtFechamento/v2_01_02", reader);

            reader = XmlReader.Create(new StringReader(xmldsig_core_schema));
            settings.Schemas.Add(null, reader);

            settings.Schemas.Compile();

            Validar(xmlDoc, settings);
        }

        /// <summary>
        /// Validates by re-reading a serialized copy, because schema checking in these settings
        /// happens only while an XmlReader consumes the input.
        /// </summary>
        private static void Validar(XmlDocument xmlDoc, XmlReaderSettings settings)
        {
            // Keeps whitespace as it is when the document is saved, so the validated text matches
            // the document's content rather than a reformatted copy.
            xmlDoc.PreserveWhitespace = true;

            MemoryStream ms = new MemoryStream();

            // The resolver, with the process's default credentials, serves any external resource
            // the validating reader needs to fetch.
            XmlUrlResolver xur = new XmlUrlResolver();
            xur.Credentials = CredentialCache.DefaultCredentials;
            settings.XmlResolver = xur;
            // Without a ValidationEventHandler on the settings, the first schema error raises an
            // exception while reading, not just a warning.
            settings.ValidationType = ValidationType.Schema;

            try
            {
                xmlDoc.Save(ms);
                ms.Flush();
                // Rewinding is required; a reader started at the end of the stream would find no
                // root element and fail.
                ms.Position = 0;

                XmlReader rXmlDoc = XmlReader.Create(ms, settings);
                xmlDoc = new XmlDocument();
                // Loading pulls the reader through the whole input, which is what triggers
                // validation; the new document only lives in this local variable.
                xmlDoc.Load(rXmlDoc);
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception carrying only the message of the parse or
                // validation error.
                throw new Exception(ex.Message);
            }
            finally
            {
                // Runs on both success and failure, so the memory stream is always released.
                if (ms != null)
                {
                    ms.Close();
                    ms.Dispose();
                }
            }
        }
    }
}
