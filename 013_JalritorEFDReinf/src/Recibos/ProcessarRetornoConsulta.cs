/*
 * Turns the XML reply of a receipt query into an EventosRecibosRetorno: the document is
 * deserialized into the schema's Reinf type, and its returned events are scanned for the one
 * wanted.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using Jalritor.EFDReinf.Schemas.v1_05_01.retornoRecibosChaveEvento;
using System.Xml;
using Evvavex.Serialization.Xml;
using XmlHelper = Evvavex.Serialization.Xml.XmlHelper;
using Reinf = Jalritor.EFDReinf.Schemas.v1_05_01.retornoRecibosChaveEvento.Reinf;

namespace Jalritor.EFDReinf.Recibos
{
    public class ProcessarRetornoConsulta
    {
        private XmlDocument _xmlRetorno;

        public ProcessarRetornoConsulta(XmlDocument xmlRetorno)
        {
            _xmlRetorno = xmlRetorno;
        }

        public EventosRecibosRetorno Processar(string idEvento, CodigoEvento codigoEvento)
        {
            // Stays null when the reply has no returned events or none of them match.
            EventosRecibosRetorno retEvento = null;

            var retEventos = XmlHelper.Deserialize<Reinf>(_xmlRetorno);

            // Both parts of the condition must hold; an empty event array skips the scan.
            if (retEventos.retornoEventos != null && retEventos.retornoEventos.evento.Length > 0)
            {
                var lstEventos = retEventos.retornoEventos.evento;
                // The loop does not stop at a match, so the last matching event wins: with ids "A"
                // and "B" and idEvento "B", the second event fills the result.
                foreach (var evento in lstEventos)
                {
                    // For R1000, any event that carries iniValid yields a result holding only
                    // DataInicioR1000, and the id comparison is skipped for that event.
                    if (codigoEvento == CodigoEvento.R1000 && evento.iniValid != null)
                    {
                        retEvento = new EventosRecibosRetorno();
                        retEvento.DataInicioR1000 = evento.iniValid;
                    }
                    else if (evento.id != null && evento.id.Equals(idEvento))
                    {
                        // Reached only for events whose id equals idEvento under an ordinal,
                        // case-sensitive comparison.
                        retEvento = new EventosRecibosRetorno();
                        retEvento.NumeroRecibo = evento.nrRecibo;
                        retEvento.DataHora = evento.dtHoraRecebimento;
                        retEvento.Situacao = evento.situacaoEvento;
                    }
                }
            }

            return retEvento;
        }
    }
}
