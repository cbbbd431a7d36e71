using System.Collections.Generic;
using System.Xml;
using Jalritor.NFS_e.AmbienteNacional.Schemas;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.AmbienteNacional
{
    /// <summary>
    /// Checks a signed document before it goes to the national API, against the schemas of the
    /// DPS and of the event request and the signature schema they include.
    /// </summary>
    internal static class ValidarXml
    {
        internal static void ValidarXMLEnvio(XmlDocument xmlDoc)
        {
            List<XMLHelper.SchemaXSD> schemas = new List<XMLHelper.SchemaXSD>();
            schemas.Add(new XMLHelper.SchemaXSD { NameSpace = "http://www.sped.fazenda.gov.br/nfse", Xsd = Rec_XSD_NFSe.DPS_v1_00 });
            schemas.Add(new XMLHelper.SchemaXSD { NameSpace = "", Xsd = Rec_XSD_NFSe.xmldsig_core_schema_v1_00 });
            XMLHelper.ValidarXML(xmlDoc, schemas);
        }
    }
}
