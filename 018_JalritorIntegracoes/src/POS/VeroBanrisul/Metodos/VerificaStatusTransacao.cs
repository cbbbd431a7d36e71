/*
 * Queries a Vero/Banrisul transaction through apiTransactionQuery.php, using the PDV token and the
 * transaction token. It then reshapes approved responses before returning them. The response
 * appears to key the transaction data by its token, so that key is renamed to "Dados" to fit the
 * fixed ApiTransactionQueryResponse model. In the NSU, a leading yyyyMMdd part is removed and the
 * object is serialized again. As a side effect, debit-installment and post-dated debit results
 * rewrite TipoCartao and Parcelas on the shared parameters.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.POS.Entidades;
using Jalritor.Integracoes.POS.VeroBanrisul.Model;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Globalization;
using System.Net.Http;

namespace Jalritor.Integracoes.POS.VeroBanrisul.Metodos
{
    public class VerificaStatusTransacao
    {
        private ParametrosSolicitarPagamento _parametros;

        private readonly string _baseUrl = "https://pdv.verostore.com.br:443/";

        public VerificaStatusTransacao(ParametrosSolicitarPagamento parametros)
        {
            _parametros = parametros;
        }

        public string Verificar()
        {
            try
            {
                var result = new Comunicacao(_baseUrl, "apiTransactionQuery.php", "")
                    .PostJsonAsync(MontaJson(), null);
                result = TrataRetornoBanrisul(result);
                return result;
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        private string MontaJson()
        {
            var request = new ApiTransactionQueryequest
            {
                pdvToken = _parametros.PDVToken
            };
            // Adds to the request's existing transactionToken list, so the model must create that
            // list itself.
            request.transactionToken.Add(_parametros.TransactionToken);
            
            var json = JsonHelper.SerializeObject(request);
            return json;
        }

        private string TrataRetornoBanrisul(string retornoBanrisul)
        {
            // Approval is detected by the substring "Aprovada" anywhere in the raw text. Other
            // responses are returned untouched.
            if(retornoBanrisul.Contains("Aprovada"))
            {
                // Replaces every occurrence of the token in the raw JSON, including any occurrence
                // inside values, not only the object key.
                retornoBanrisul = retornoBanrisul.Replace(_parametros.TransactionToken,"Dados");
                var retornoDesserializado = JsonHelper.DeserializeObject<ApiTransactionQueryResponse>(retornoBanrisul);
                // Only an NSU of 8 or more characters whose first eight parse as a yyyyMMdd date
                // loses that prefix. For example, "12345678901" keeps all its characters, because
                // "12345678" is not a valid date.
                if (retornoDesserializado.Dados.nsu.Length >= 8)
                {
                    var dataCartao = retornoDesserializado.Dados.nsu.Substring(0, 8);
                    if (DateTime.TryParseExact(dataCartao, "yyyyMMdd", null, DateTimeStyles.None, out _))
                    {
                        retornoDesserializado.Dados.nsu = retornoDesserializado.Dados.nsu.Substring(8);
                    }
                }
                // The returned text is the serialized model, so response fields that the model
                // does not declare are no longer present.
                retornoBanrisul = JsonHelper.SerializeObject(retornoDesserializado);
                
                // Both debit variants are recorded as TipoCartao 0, the value the create calls
                // treat as credit. Installment debit takes its installment count from the
                // response, and post-dated debit gets one installment.
                if(retornoDesserializado.Dados.transaction_name.Equals("Débito Parcelado"))
                {
                    _parametros.TipoCartao = 0;
                    _parametros.Parcelas = ConversorHelper.Int(retornoDesserializado.Dados.installments);
                }
                else if(retornoDesserializado.Dados.transaction_name.Equals("Débito Pré-Datado"))
                {
                    _parametros.TipoCartao = 0;
                    _parametros.Parcelas = 1;
                }
            }

            return retornoBanrisul;
        }
    }
}
