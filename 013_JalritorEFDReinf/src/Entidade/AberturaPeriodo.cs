/*
 * Carries only an event identifier and the results returned for that event.
 */
using System.Xml.Serialization;

namespace Jalritor.EFDReinf.Entidade
{
    public class AberturaPeriodo : IEntidade
    {
        public string ID { get; set; }
        public Retornos retEventos;
    }
}
