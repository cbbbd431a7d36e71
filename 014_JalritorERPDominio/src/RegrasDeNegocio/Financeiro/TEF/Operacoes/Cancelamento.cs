/*
 * Cancels a card payment through the TEF service and handles the receipts it returns. Cancelar
 * builds a cancellation payload from the payment's value, NSU, date, time and acquirer. It wraps
 * that payload with the stored settings, serializes it and waits synchronously for
 * GerenciadorComunicacaoWeb. An error text in the reply becomes a RegraDeNegocioException.
 * Otherwise both receipt copies are printed when the sale is not finalized, or returned as one
 * string when it is.
 */
#region Using
using System;
using System.Collections.Generic;
using System.Text;
using System.Web.UI;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades;
using Jalritor.ERP.Dominio.SignalR;
using Jalritor.Util.UI.Mensagens.Exception;
#endregion
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Operacoes
{
    public class Cancelamento
    {
        #region Propriedade
        private readonly TransacaoTEFParametrosControle _parametros;
        #endregion

        #region Construtor
        public Cancelamento(TransacaoTEFParametrosControle parametros)
        {
            _parametros = parametros;
        }
        #endregion

        #region Métodos
        public string Cancelar(TransacaoFormasPagamento formasPagamento, UpdatePanel upp, bool vendaFinalizada)
        {
            var retorno = string.Empty;

            // A null Valor is sent as 0.
            var transacaoCancelmaneto = new TransacaoCancelamento(formasPagamento.Valor.GetValueOrDefault(), formasPagamento.NSUCartao, formasPagamento.TEFDataTransacao, formasPagamento.TEFHoraTransacao, formasPagamento.TEFRedeAdquirente);

            // The cancellation is serialized to a string here, and the whole wrapper is serialized
            // again on the next step.
            var parametros = new ParametrosTransacaoTEF(TipoTransacao.Cancelamento, Evvavex.Serialization.Json.JsonHelper.SerializeObject(transacaoCancelmaneto), _parametros.TipoTEF, _parametros.CNPJEmpresa, _parametros.InformacoesSubAdquirencia);

            var json = Evvavex.Serialization.Json.JsonHelper.SerializeObject(parametros);

            // This blocks the calling thread until the async call completes, and 0 is passed as
            // the last argument where Vender passes the user code.
            var resultado = new GerenciadorComunicacaoWeb(null).TransacaoTef(json, _parametros.Token, _parametros.Diretorio, 0).GetAwaiter().GetResult();

            if (!string.IsNullOrEmpty(resultado.Erro))
                throw new RegraDeNegocioException(resultado.Erro);

            var transacaoTEFRetorno = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<TransacaoTEFRetorno>(resultado.Conteudo);

            // For an unfinished sale both copies are printed immediately and the method returns an
            // empty string.
            if (!vendaFinalizada)
            {
                var listCupom = new List<string>();

                var cupom1 = new StringBuilder();
                var cupom2 = new StringBuilder();

                // AppendLine adds a line break after each copy, and a null copy becomes the line
                // break alone.
                cupom1.AppendLine(transacaoTEFRetorno.Via_1);
                cupom2.AppendLine(transacaoTEFRetorno.Via_2);

                listCupom.Add(cupom1.ToString());
                listCupom.Add(cupom2.ToString());

                new Impressao(_parametros, null).ImprimirComprovante(listCupom, upp);
            }
            else
            {
                // For a finished sale the caller gets the copies separated by a blank line: "A"
                // and "B" give A, two line breaks, then B.
                retorno = transacaoTEFRetorno.Via_1 + Environment.NewLine + Environment.NewLine + transacaoTEFRetorno.Via_2;
            }

            return retorno;
        }
        #endregion
    }
}
