/*
 * Polls the iFood order events endpoint for the configured merchant, maps each returned event into
 * the integration's own event entity, and posts acknowledgments back for a list of such entities.
 * ConsultarEventos and ConfirmarEventos are the public entry points, and both build requests
 * through Comunicacao from the shared configuration's web service address, bearer token and
 * merchant id. Every failure goes to iFoodHelper.TrataErro, which always throws, so callers get a
 * RegraDeNegocioException or TokenException rather than a partial result.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Metodos
{
    internal class EventosPolling
    {
        /// <summary>
        /// Supplies the endpoint base, access token and merchant id to every request; it is set
        /// only in the constructor.
        /// </summary>
        private ECommerceDeliveryConfiguracao _configuracao;

        public EventosPolling(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
        }

        public List<Entidades.EventosPolling> ConsultarEventos()
        {
            List<Entidades.EventosPolling> eventos = new List<Entidades.EventosPolling>();

            try
            {
                var eventsPolling = GetEventsPolling();

                // A null or empty poll result returns the empty list at once; a missing metaData
                // gives an empty cancel origin and reason instead of null.
                if (eventsPolling?.Count > 0)
                    eventos = eventsPolling.Select(ev => new Entidades.EventosPolling
                    {
                        IdEvento = ev.id,
                        IdPedido = ev.orderId,
                        Status = ev.fullcode,
                        DataCriacao = Evvavex.Util.ConversorHelper.Date(ev.createdAt),
                        OrigemCancelamento = ev.metaData?.CANCEL_ORIGIN ?? string.Empty,
                        MotivoCancelamento = ev.metaData?.CANCEL_REASON ?? string.Empty,
                    }).ToList();
                else
                    return eventos;
            }
            catch (System.Net.WebException webEx)
            {
                // TrataErro always throws, so none of these handlers falls through to the return
                // below; that return is reached only after a successful mapping.
                iFoodHelper.TrataErro(webEx);
            }
            catch (RequestException reqEx)
            {
                iFoodHelper.TrataErro(reqEx.Message);
            }
            catch (RegraDeNegocioException regEx)
            {
                iFoodHelper.TrataErro(regEx.Message);
            }
            catch (System.Exception ex)
            {
                iFoodHelper.TrataErro(ex.Message);
            }
            return eventos;
        }

        public void ConfirmarEventos(List<Entidades.EventosPolling> eventosPolling)
        {
            try
            {
                var json = MontaJsonConfirmarEventos(eventosPolling);
                PostAcknowledgeEvents(json);
            }
            catch (System.Net.WebException webEx)
            {
                iFoodHelper.TrataErro(webEx);
            }
            catch (RegraDeNegocioException regEx)
            {
                iFoodHelper.TrataErro(regEx.Message);
            }
            catch (System.Exception ex)
            {
                iFoodHelper.TrataErro(ex.Message);
            }
        }

        private string MontaJsonConfirmarEventos(List<Entidades.EventosPolling> eventosPolling)
        {
            // Each acknowledgment object carries only the event id, so two events produce a JSON
            // array of two objects holding just their ids. A null list makes Select throw, and the
            // generic handler turns that into a business-rule error.
            var eventsPolling = eventosPolling.Select(ev => new Model.EventsPolling
            {
                id = ev.IdEvento
            }).ToList();

            return JsonHelper.SerializeObject(eventsPolling);
        }

        private List<Model.EventsPolling> GetEventsPolling()
        {
            // The configured merchant id goes in the x-polling-merchants header, and the response
            // body is deserialized as a list of events.
            var json = new Comunicacao(_configuracao.WebService, "/order/v1.0/events:polling", null)
            .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
            .asParameterHeader(new ParameterHeader
            {
                Name = "x-polling-merchants",
                Value = _configuracao.MerchantIDiFood
            })
            .GetAsync();

            return JsonHelper.DeserializeObject<List<Model.EventsPolling>>(json);
        }

        private void PostAcknowledgeEvents(string json)
        {
            // The response is not read, so only an exception signals failure, and ConfirmarEventos
            // catches it.
            new Comunicacao(_configuracao.WebService, "/order/v1.0/events/acknowledgment", null)
             .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
             .PostJsonAsync(json, null);
        }
    }
}
