/*
 * Wraps one delivery-platform configuration and turns each public call into a short-lived helper
 * from Metodos that does the HTTP work. The constructor trims a trailing slash from both base
 * URLs. Token calls write new tokens into that same configuration object. The order and restaurant
 * calls then read AccessTokenDeliveryMuch at the moment they are made. So GeraTokenAcesso must
 * have run first, or the helpers send an empty bearer token.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Metodos;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch
{
    public class DeliveryMuch
    {
        ECommerceDeliveryConfiguracao _eCommerceDeliveryConfiguracao;

        public DeliveryMuch(ECommerceDeliveryConfiguracao eCommerceDeliveryConfiguracao)
        {
            _eCommerceDeliveryConfiguracao = eCommerceDeliveryConfiguracao;
            if (_eCommerceDeliveryConfiguracao.WebService.LastIndexOf("/") == (_eCommerceDeliveryConfiguracao.WebService.Length - 1))
                _eCommerceDeliveryConfiguracao.WebService = _eCommerceDeliveryConfiguracao.WebService.Remove(_eCommerceDeliveryConfiguracao.WebService.LastIndexOf("/"));
            if (_eCommerceDeliveryConfiguracao.WebServiceAutenticacao.LastIndexOf("/") ==
                (_eCommerceDeliveryConfiguracao.WebServiceAutenticacao.Length - 1))
                _eCommerceDeliveryConfiguracao.WebServiceAutenticacao = _eCommerceDeliveryConfiguracao.WebServiceAutenticacao
                    .Remove(_eCommerceDeliveryConfiguracao.WebServiceAutenticacao.LastIndexOf("/"));
        }

        /// <summary>
        /// Runs the password login only when both the access and refresh tokens are empty. If
        /// either one is set, it refreshes instead. Autenticacao writes the new tokens into the
        /// configuration it was given, and that object is what is returned, so callers can persist
        /// it.
        /// </summary>
        public ECommerceDeliveryConfiguracao GeraTokenAcesso()
        {
            if (string.IsNullOrEmpty(_eCommerceDeliveryConfiguracao.AccessTokenDeliveryMuch) &&
                string.IsNullOrEmpty(_eCommerceDeliveryConfiguracao.RefreshTokenDeliveryMuch))
            {
                new Autenticacao(_eCommerceDeliveryConfiguracao).GeraTokenAcesso();
                return _eCommerceDeliveryConfiguracao;
            }
            new Autenticacao(_eCommerceDeliveryConfiguracao).AtualizaTokenAcesso();
            return _eCommerceDeliveryConfiguracao;
        }

        public void AlteraStatusRestaurante(bool fechar)
        {
            // A new Administracao is built per call with the current token, so a token refreshed
            // since the last call is picked up.
            new Administracao(_eCommerceDeliveryConfiguracao.WebService,
                              _eCommerceDeliveryConfiguracao.MerchantIDDeliveryMuch,
                              _eCommerceDeliveryConfiguracao.AccessTokenDeliveryMuch)
                .AlterarStatusRestaurante(fechar);
        }

        public void AlterarTemposMediosEntregaBusca(int tempoEntrega, int tempoRetirada)
        {
            new Administracao(_eCommerceDeliveryConfiguracao.WebService,
                              _eCommerceDeliveryConfiguracao.MerchantIDDeliveryMuch,
                              _eCommerceDeliveryConfiguracao.AccessTokenDeliveryMuch).AlterarTemposMediosEntregaBusca(
                tempoEntrega, tempoRetirada);
        }

        /// <summary>
        /// Here Pedido is the Metodos class that talks to the API, while the result uses the
        /// Entidades.Pedido type.
        /// </summary>
        public List<Entidades.Pedido> RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            return
                new Metodos.Pedido(_eCommerceDeliveryConfiguracao.WebService, _eCommerceDeliveryConfiguracao.AccessTokenDeliveryMuch)
                    .RetornaPedidos(pedidoFiltros);
        }

        public void AlterarStatusPedido(PedidoStatus pedidoDelivery)
        {
            new Metodos.Pedido(_eCommerceDeliveryConfiguracao.WebService, _eCommerceDeliveryConfiguracao.AccessTokenDeliveryMuch)
                .AlterarStatusPedido(pedidoDelivery);
        }
    }
}
