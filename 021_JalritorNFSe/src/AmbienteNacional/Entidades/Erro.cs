/*
 * Holds one error from a reply with the same fields as Alerta: message, parameters, code,
 * description and complement.
 */
namespace Jalritor.NFS_e.AmbienteNacional.Entidades {
    
    public class Erro {
        
        public string mensagem { get; set; }
        
        public System.Collections.Generic.List<string> parametros { get; set; }
        
        public string codigo { get; set; }
        
        public string descricao { get; set; }
        
        public string complemento { get; set; }
    }
}
