/*
 * Holds the protocol number used to query a period closing, with its id and returned results.
 */
using System.Xml.Serialization;


namespace Jalritor.EFDReinf.Entidade
{
    public class ConsultaFechamentoPeriodo : IEntidade
    {
        public Retornos retEventos;
        public string ID { get; set; }
        public string NumeroProtocolo { get; set; }
    }
}
