/*
 * Request body that carries an event request in a single string property.
 */
namespace Jalritor.NFS_e.AmbienteNacional.Entidades {

    public class EventoRequest {

        public string pedidoRegistroEventoXmlGZipB64 { get; set; }

    }
}
