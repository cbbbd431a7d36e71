/*
 * Request body that carries a DPS in a single string property, dpsXmlGZipB64.
 */
namespace Jalritor.NFS_e.AmbienteNacional.Entidades {
    
    public class DPSRequest {

        public string dpsXmlGZipB64 { get; set; }

    }

}
