/*
 * Creates a payment on a Vero/Banrisul terminal by posting JSON to the PDV API's
 * apiTransactionCreate.php endpoint. No authentication header is sent: the PDV token and merchant
 * document go in the body. MontaJson picks the method string from TipoCartao, TipoParcelamento and
 * Parcelas, and the raw response text is returned to the caller. Failures are rethrown as
 * RegraDeNegocioException with the original message.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.POS.Entidades;
using Jalritor.Integracoes.POS.VeroBanrisul.Model;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.Integracoes.POS.VeroBanrisul.Metodos
{
    public class CriarTransacao
    {
        private readonly string _baseUrl = "https://pdv.verostore.com.br:443/";

        private ParametrosSolicitarPagamento _parametros;

        public CriarTransacao(ParametrosSolicitarPagamento parametros)
        {
            _parametros = parametros;
        }

        public string Criar()
        {
            try
            {
                var result = new Comunicacao(_baseUrl, "apiTransactionCreate.php", "")
                    .PostJsonAsync(MontaJson(), null);
                return result;
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        private string MontaJson()
        {
            // The amount is sent in integer cents, in the same way as the Pagar.me order. For
            // example, 10.00 becomes 1000. pdvVersion, comments, waitUser and print are fixed
            // values.
            var request = new ApiTransactionCreateRequest()
            {
                pdvToken = _parametros.PDVToken,
                pdvVersion = "1.00.00",
                merchantDocumentNumber = _parametros.MerchantDocumentNumber,
                amount = ConversorHelper.Int(FormatHelper.ValorDecimalToString(_parametros.ValorPagamento, 2, '.').Replace(".","")),
                comments = "caixa",
                method = _parametros.MetodoPagamentoVeroBanri.RetornaDescricaoDoEnumerado(true),
                waitUser = false,
                print = true
            };

            // Card types 0, 1 and 2 override the configured MetodoPagamentoVeroBanri. Any other
            // value keeps it.
            if(_parametros.TipoCartao == 0)
            {
                if (_parametros.TipoParcelamento == TipoParcelamento.Lojista)
                    request.method = MetodoPagamentoVeroBanri.CREDIT_NX_STORE.RetornaDescricaoDoEnumerado(true);
                else
                    request.method = MetodoPagamentoVeroBanri.CREDIT_NX_ISSUER.RetornaDescricaoDoEnumerado(true);
            }
            else if(_parametros.TipoCartao == 1)
            {
                request.method = MetodoPagamentoVeroBanri.DEBIT_UNDEFINED.RetornaDescricaoDoEnumerado(true);
            }
            else if (_parametros.TipoCartao == 2)
            {
                request.method = MetodoPagamentoVeroBanri.QRCODE_VERO_X.RetornaDescricaoDoEnumerado(true);
            }
            
            // The check is on the method's description text. If that text contains "CREDIT" in any
            // case, one installment switches the method to CREDIT_1X and leaves installments
            // unset. Any other count keeps the multi-installment method and sends installments
            // equal to Parcelas.
            if(VerificaPagamentoCredito(request.method))
            {
                if (_parametros.Parcelas == 1)
                    request.method = MetodoPagamentoVeroBanri.CREDIT_1X.RetornaDescricaoDoEnumerado(true);
                else
                    request.installments = _parametros.Parcelas;
            }
            // Null properties, such as installments when they were not assigned above, are left
            // out of the JSON.
            var serializerSettings = new JsonSerializerSettings { NullValueHandling = NullValueHandling.Ignore, };
            var json = JsonConvert.SerializeObject(request, serializerSettings);
            return json;
        }

        private bool VerificaPagamentoCredito(string method)
        {
            // Upper-cases before searching, so "credit" and "Credit" also match. A null method
            // would throw here.
            return method.ToUpper().Contains("CREDIT");
        }
    }
}
