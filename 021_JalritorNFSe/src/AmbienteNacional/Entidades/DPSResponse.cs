namespace Jalritor.NFS_e.AmbienteNacional.Entidades {
    using System.Collections.Generic;

    /// <summary>
    /// Answer of the national API to a DPS submission and to an NFS-e query: the NFS-e issued
    /// (its access key and its XML gzip-compressed, then Base64-encoded) or the errors and alerts
    /// that kept it from being issued.
    /// </summary>
    public class DPSResponse {
        public int tipoAmbiente { get; set; }
        public string versaoAplicativo { get; set; }
        public System.DateTime dataHoraProcessamento { get; set; }
        public string idDps { get; set; }
        public string chaveAcesso { get; set; }
        public string nfseXmlGZipB64 { get; set; }
        public List<Alerta> alertas { get; set; }
        public List<Erro> erros { get; set; }
    }
}
