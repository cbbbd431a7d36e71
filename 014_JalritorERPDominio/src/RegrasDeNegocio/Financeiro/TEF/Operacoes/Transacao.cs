/*
 * Runs a card sale through the TEF service. Vender builds the request with MontaJSONTransacaoTEF,
 * sends it with the stored token, directory and user code, waits synchronously, and returns the
 * deserialized TransacaoTEFRetorno. An error text in the reply becomes a RegraDeNegocioException,
 * so a returned object always comes from a reply with an empty Erro.
 */
#region Using
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades;
using Jalritor.ERP.Dominio.SignalR;
using Jalritor.Util.UI.Mensagens.Exception;
#endregion
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Operacoes
{
    public class Transacao
    {
        #region Propriedade
        private readonly TransacaoTEFParametrosControle _parametros;
        #endregion

        #region Construtor
        public Transacao(TransacaoTEFParametrosControle parametros)
        {
             _parametros = parametros;
        }
        #endregion

        #region Métodos
        public TransacaoTEFRetorno Vender(decimal valor, string numeroDocumento, int numeroParcelasCondicaoPagamento = 0)
        {
            // Unlike cancellation and confirmation, this call passes the user code from the
            // parameters instead of 0.
            var resultado = new GerenciadorComunicacaoWeb(null).TransacaoTef(MontaJSONTransacaoTEF(valor, numeroDocumento, numeroParcelasCondicaoPagamento), _parametros.Token, _parametros.Diretorio, _parametros.codUsuarios).GetAwaiter().GetResult();

            if (!string.IsNullOrEmpty(resultado.Erro))
                throw new RegraDeNegocioException(resultado.Erro);

            return Evvavex.Serialization.Json.JsonHelper.DeserializeObject<TransacaoTEFRetorno>(resultado.Conteudo);
        }

        /// <summary>
        /// The sale is serialized to a JSON string that becomes the content of
        /// ParametrosTransacaoTEF, and the wrapper is then serialized as a whole. The optional
        /// installment count defaults to 0.
        /// </summary>
        private string MontaJSONTransacaoTEF(decimal valor, string numeroDocumento, int numeroParcelasCondicaoPagamento = 0)
        {
            var transacaoVenda = new TransacaoVenda(valor, numeroDocumento, numeroParcelasCondicaoPagamento);

            var parametros = new ParametrosTransacaoTEF(TipoTransacao.VendaConfirmada, Evvavex.Serialization.Json.JsonHelper.SerializeObject(transacaoVenda), _parametros.TipoTEF, _parametros.CNPJEmpresa, _parametros.InformacoesSubAdquirencia);

            return Evvavex.Serialization.Json.JsonHelper.SerializeObject(parametros);
        }
        #endregion
    }
}
