/*
 * Holds one alert from a reply as plain settable fields: message, its parameter list, a code, a
 * description and a complement.
 */
namespace Jalritor.NFS_e.AmbienteNacional.Entidades {
    
    public class Alerta {
        
        public string mensagem { get; set; }
        
        public System.Collections.Generic.List<string> parametros { get; set; }
        
        public string codigo { get; set; }
        
        public string descricao { get; set; }
        
        public string complemento { get; set; }
    }
}
