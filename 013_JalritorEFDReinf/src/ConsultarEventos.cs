/*
 * Hands the events to a ConsultarRecibosReinf built for the given service, then returns the result
 * of its Consultar call.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.Recibos;

namespace Jalritor.EFDReinf
{
    public class ConsultarEventos
    {
        public EventosRecibosRetorno Consultar(EventosRecibos eventos, EventosRecibosServico servico)
        {
            var consultar = new ConsultarRecibosReinf(servico);

            consultar.ConsultarRecibosEventos(eventos);
           
            return consultar.Consultar();
        }
    }
}
