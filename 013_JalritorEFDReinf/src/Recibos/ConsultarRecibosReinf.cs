/*
 * Dispatches a receipt query to the per-event class that matches the event code.
 * ConsultarRecibosEventos stores the request and writes its ID into the shared service object.
 * Consultar then picks the class, which copies that service when it is constructed, and passes it
 * the keys for that event. Callers must call ConsultarRecibosEventos before Consultar.
 */
using Jalritor.EFDReinf.Entidade;

namespace Jalritor.EFDReinf.Recibos
{
    internal class ConsultarRecibosReinf : ConsultarRecibo
    {
        /// <summary>
        /// Set only by ConsultarRecibosEventos; Consultar reads it without a null check, so calling
        /// Consultar first throws a NullReferenceException.
        /// </summary>
        protected EventosRecibos _evento;

        internal ConsultarRecibosReinf(EventosRecibosServico servico) : base(servico) { }

        internal override void ConsultarRecibosEventos(EventosRecibos eventos)
        {
            _evento = eventos;
            // This must happen before Consultar, because each per-event class reads IDEvento from
            // the service in its constructor, and ProcessarRetornoConsulta matches the returned
            // events against it.
            _servico.IDEvento = eventos.ID;
        }

        internal override EventosRecibosRetorno Consultar()
        {
            // Stays an empty result for a code with no case, such as "R4010" with the prefix or
            // "9999"; a matched case replaces it with the query's result, which can be null.
            EventosRecibosRetorno retorno = new EventosRecibosRetorno();
            switch (_evento.evento)
            {
                // Each case passes a different set of keys, and the argument order must follow the
                // Consultar signature of the class it calls.
                case "1000":
                    ConsultarReciboR1000 consultarReciboR1000 = new ConsultarReciboR1000(_servico);
                    retorno = consultarReciboR1000.Consultar(_evento.tipoInscricaoContribuinte, _evento.numeroInscricaoContribuinte);
                    break;
                case "2010":
                    ConsultarReciboR2010 consultarReciboR2010 = new ConsultarReciboR2010(_servico);
                    retorno = consultarReciboR2010.Consultar(_evento.tipoInscricaoContribuinte, _evento.numeroInscricaoContribuinte, _evento.periodoApuracao,_evento.tipoInscricaoEstabelecimento, _evento.numeroInscricaoEstabelecimento ,_evento.cnpjPrestador);
                    break;
                case "2020":
                    ConsultarReciboR2020 consultarReciboR2020 = new ConsultarReciboR2020(_servico);
                    // This case passes the establishment number but not its type, followed by the
                    // taker's type and number.
                    retorno = consultarReciboR2020.Consultar(_evento.tipoInscricaoContribuinte, _evento.numeroInscricaoContribuinte, _evento.periodoApuracao, _evento.numeroInscricaoEstabelecimento,_evento.tipoInscricaoTomador,_evento.numeroInscricaoTomador);
                    break;
                case "2050":
                    ConsultarReciboR2050 consultarReciboR2050 = new ConsultarReciboR2050(_servico);
                    // Only the establishment number is passed here, after the period.
                    retorno = consultarReciboR2050.Consultar(_evento.tipoInscricaoContribuinte, _evento.numeroInscricaoContribuinte, _evento.periodoApuracao, _evento.numeroInscricaoEstabelecimento);
                    break;
                case "2055":
                    ConsultarReciboR2055 consultarReciboR2055 = new ConsultarReciboR2055(_servico);
                    // The producer type comes before the producer number, which reverses the field
                    // order in EventosRecibos.
                    retorno = consultarReciboR2055.Consultar(_evento.tipoInscricaoContribuinte, _evento.numeroInscricaoContribuinte, _evento.periodoApuracao,  _evento.tipoInscricaoEstabelecimento,_evento.numeroInscricaoEstabelecimento, _evento.tipoInscricaoProdutor ,_evento.numeroInscricaoProdutor);
                    break;
                case "2098":
                    ConsultarReciboR2098 consultarReciboR2098 = new ConsultarReciboR2098(_servico);
                    retorno = consultarReciboR2098.Consultar(_evento.tipoInscricaoContribuinte, _evento.numeroInscricaoContribuinte, _evento.periodoApuracao);
                    break;
                case "2099":
                    ConsultarReciboR2099 consultarReciboR2099 = new ConsultarReciboR2099(_servico);
                    retorno = consultarReciboR2099.Consultar(_evento.tipoInscricaoContribuinte, _evento.numeroInscricaoContribuinte, _evento.periodoApuracao);
                    break;
                case "4010":
                    ConsultarReciboR4010 consultarReciboR4010 = new ConsultarReciboR4010(_servico);
                    // Sends the individual's CPF; the "4020" case below sends the CNPJ instead.
                    retorno = consultarReciboR4010.Consultar(_evento.tipoInscricaoContribuinte, _evento.numeroInscricaoContribuinte, _evento.periodoApuracao, _evento.tipoInscricaoEstabelecimento, _evento.numeroInscricaoEstabelecimento, _evento.cpfBeneficiario);
                    break;
                case "4020":
                    ConsultarReciboR4020 consultarReciboR4020 = new ConsultarReciboR4020(_servico);
                    retorno = consultarReciboR4020.Consultar(_evento.tipoInscricaoContribuinte, _evento.numeroInscricaoContribuinte, _evento.periodoApuracao, _evento.tipoInscricaoEstabelecimento, _evento.numeroInscricaoEstabelecimento, _evento.cnpjBeneficiario);
                    break;
            }
            return retorno;
        }
    }
}
