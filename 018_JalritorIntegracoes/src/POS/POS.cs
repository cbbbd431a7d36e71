/*
 * Front door for card-terminal payments. The constructor checks that the chosen terminal type has
 * the credentials it needs. Each public operation then switches on that type, builds a fresh
 * provider helper from the same parameter object and returns the helper's string result. Stone
 * goes through the Pagarme order helper, and Vero/Banrisul goes through one class per operation.
 * An operation a type does not support does nothing and returns an empty string, and any other
 * terminal type is built without credential checks.
 */
using Jalritor.Integracoes.POS.Entidades;
using Jalritor.Integracoes.POS.Pagarme.Metodos;
using Jalritor.Integracoes.POS.VeroBanrisul.Metodos;
using System;
using System.Net;

namespace Jalritor.Integracoes.POS
{
    public class POS
    {
        private readonly ParametrosSolicitarPagamento _parametros;
        public POS(ParametrosSolicitarPagamento parametros)
        {
            _parametros = parametros;
            // SecurityProtocol is a process-wide setting and the second assignment replaces the
            // first. After construction, later ServicePointManager-based connections in the
            // process negotiate TLS 1.2 only.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Ssl3;
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            switch (_parametros.TipoPOS)
            {
                case TipoPOS.Stone:
                    // Stone needs only the private key. A null or empty key stops construction
                    // with a business-rule exception.
                    if (string.IsNullOrEmpty(_parametros.PrivateKey)) throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Chave Privada não configurada! Revise a configuração do dispositivo para informar a chave privada da sua conta na PagarMe.");
                    break;
                case TipoPOS.VeroBanrisul:
                    if (string.IsNullOrEmpty(_parametros.PDVToken))
                        throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Token do PDV não configurado! Revisa a configuração do dispositivo Vero/Banrisul.");

                    // The device token check uses IsNullOrWhiteSpace, so a token made only of
                    // spaces is rejected. The PDV token check above rejects only null or empty
                    // values.
                    if (string.IsNullOrWhiteSpace(_parametros.DeviceToken))
                        throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Token do dispositivo não configurado! Revisa a configuração do dispositivo Vero/Banrisul.");
                    break;
            }
        }

        /// <summary>
        /// Fluent setter that writes into the shared parameter object. Because that object is a
        /// reference held by the caller, the caller sees the change, and every helper built
        /// afterwards picks it up.
        /// </summary>
        public POS asTipoParcelamento(TipoParcelamento tipoParcelamento)
        {
            _parametros.TipoParcelamento = tipoParcelamento;
            return this;
        }

        /// <summary>
        /// Only Vero/Banrisul has a linking step; every other type gets an empty string back.
        /// </summary>
        public string VincularPDVMaquinha()
        {
            string result = string.Empty;
            switch (_parametros.TipoPOS)
            {
                case TipoPOS.VeroBanrisul:
                    result = new VincularPDVMaquininha(_parametros).Vincular();
                    break;
            }
            return result;
        }

        /// <summary>
        /// Starts the charge on the terminal and returns the provider helper's response text
        /// unchanged.
        /// </summary>
        public string SolicitarPagamento()
        {
            string result = string.Empty;
            switch (_parametros.TipoPOS)
            {
                case TipoPOS.Stone:
                    return new PedidoDireto(_parametros).Criar();
                case TipoPOS.VeroBanrisul:
                    return new CriarTransacao(_parametros).Criar();
            }
            return result;
        }

        /// <summary>
        /// Only Vero/Banrisul can be polled for status; Stone and other types return an empty
        /// string.
        /// </summary>
        public string VerificaStatusTransacao()
        {
            string result = string.Empty;
            switch (_parametros.TipoPOS)
            {
                case TipoPOS.VeroBanrisul:
                    return new VerificaStatusTransacao(_parametros).Verificar();   
            }
            return result;
        }

        /// <summary>
        /// Stone cancels by closing its order with the status "canceled", while Vero/Banrisul calls
        /// its own cancel endpoint.
        /// </summary>
        public string CancelarSolicitacaoPagamento()
        {
            string result = string.Empty;
            switch (_parametros.TipoPOS)
            {
                case TipoPOS.Stone:
                    return new PedidoDireto(_parametros).FecharPedido("canceled");
                case TipoPOS.VeroBanrisul:
                    return new CancelarTransacao(_parametros).Cancelar();
            }
            return result;
        }

        /// <summary>
        /// Only Stone clears pending requests; for every other type this does nothing.
        /// </summary>
        public void CancelarSolicitacoesPagamentosPendentes()
        {
            switch (_parametros.TipoPOS)
            {
                case TipoPOS.Stone:
                    new PedidoDireto(_parametros).CancelaPedidosPendentes();
                    break;
            }
        }
        /// <summary>
        /// Only Stone has an explicit confirmation, which closes the order as "paid"; other types
        /// return an empty string.
        /// </summary>
        public string ConfirmarPagamento()
        {
            string result = string.Empty;
            switch (_parametros.TipoPOS)
            {
                case TipoPOS.Stone:
                    return new PedidoDireto(_parametros).FecharPedido("paid");
            }
            return result;
        }
    }
}
