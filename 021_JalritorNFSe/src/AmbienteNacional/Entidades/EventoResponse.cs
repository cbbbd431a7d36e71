/*
 * Reply to an event request: environment type, application version, processing time, the returned
 * event as one string, and an Erro object with message, code and details.
 */
namespace Jalritor.NFS_e.AmbienteNacional.Entidades {
    using System;
    
    
    public class EventoResponse {
        
        /// <remarks/>
        public int tipoAmbiente { get; set; }
        
        /// <remarks/>
        public string versaoAplicativo { get; set; }
        
        /// <remarks/>
        public System.DateTime dataHoraProcessamento { get; set; }
        
        /// <remarks/>
        public string eventoXmlGZipB64 { get; set; }
        
        public Erro erro { get; set; }
    }
}
