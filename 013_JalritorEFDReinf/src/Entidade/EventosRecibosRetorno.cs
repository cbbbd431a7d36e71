/*
 * Result of a receipt query; ProcessarRetornoConsulta fills either DataInicioR1000 alone, or the
 * receipt, date-time and situation, and never sets ID.
 */
namespace Jalritor.EFDReinf.Entidade
{
    public class EventosRecibosRetorno
    {
        public string DataHora { get; set; }
        public string NumeroRecibo { get; set; }
        public string ID { get; set; }
        public string Situacao { get; set; }
        public string DataInicioR1000 { get; set; }
    }
}
