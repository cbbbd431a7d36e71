using System.IO;

namespace Jalritor.Integracoes.Sigep.Schemas
{
    /// <summary>
    /// The check of a pre-posting list file (SIGEPWEB_VALIDADOR_XML_V2.xsd), built into the
    /// assembly.
    /// </summary>
    internal static class Rec_XSD_SIGEP
    {
        internal static string SIGEPWEB_VALIDADOR_XML_V2
        {
            get
            {
                using (var stream = typeof(Rec_XSD_SIGEP).Assembly.GetManifestResourceStream("Jalritor.Integracoes.Sigep.Schemas.SIGEPWEB_VALIDADOR_XML_V2.xsd"))
                using (var reader = new StreamReader(stream))
                    return reader.ReadToEnd();
            }
        }
    }
}
