/*
 * Defines an abstract base that holds an EventosRecibosServico for receipt queries; subclasses
 * must implement both the event-loading step and Consultar.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;

namespace Jalritor.EFDReinf.Recibos
{
    abstract class ConsultarRecibo
    {
        protected EventosRecibosServico _servico;

        internal ConsultarRecibo(EventosRecibosServico servico)
        {
            _servico = servico;
        }

        abstract internal void ConsultarRecibosEventos(EventosRecibos eventos);

        abstract internal EventosRecibosRetorno Consultar();
    }
}
