/*
 * Confirms with the TEF service every card payment line that is not yet confirmed. Confirmar sends
 * one Confirmacao request per such line, built from its finalization code, acquirer, NSU and
 * transaction id. It reuses a single GerenciadorComunicacaoWeb and waits synchronously for each
 * call, so the requests go out one after another in list order.
 */
#region Using
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades;
using Jalritor.ERP.Dominio.SignalR;
#endregion
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Operacoes
{
    public class Confirmacao
    {
        #region Propriedade
        private readonly TransacaoTEFParametrosControle _parametros;
        #endregion
        #region Construtor
        public Confirmacao(TransacaoTEFParametrosControle parametros)
        {
            _parametros = parametros;
        }
        #endregion
        #region Métodos
        public void Confirmar(IList<TransacaoFormasPagamento> formasPagamentos)
        {
            // A null or empty list does nothing.
            if ((formasPagamentos?.Count ?? 0) > 0)
            {
                // One communication object serves every request in the loop.
                var gerenciadorComunicacaoWeb = new GerenciadorComunicacaoWeb(null);
                foreach (var tefRetorno in formasPagamentos)
                {
                    // Lines already confirmed are skipped.
                    if (!tefRetorno.TEFConfirmado)
                    {
                        // The second argument is always sent as an empty string.
                        var transacaoConfirmacao = new TransacaoConfirmacao(tefRetorno.CodigoFinalizacaoTransacaoCartao, string.Empty, tefRetorno.TEFRedeAdquirente, tefRetorno.NSUCartao, tefRetorno.IDTransacaoCartao);

                        var parametros = new ParametrosTransacaoTEF(TipoTransacao.Confirmacao, Evvavex.Serialization.Json.JsonHelper.SerializeObject(transacaoConfirmacao), _parametros.TipoTEF, _parametros.CNPJEmpresa, _parametros.InformacoesSubAdquirencia);

                        var json = Evvavex.Serialization.Json.JsonHelper.SerializeObject(parametros);

                        // Each call blocks until it finishes before the next line is processed.
                        var resultado = gerenciadorComunicacaoWeb.TransacaoTef(json, _parametros.Token, _parametros.Diretorio, 0).GetAwaiter().GetResult();
                    }
                }
            }
        }
        #endregion
    }
}
