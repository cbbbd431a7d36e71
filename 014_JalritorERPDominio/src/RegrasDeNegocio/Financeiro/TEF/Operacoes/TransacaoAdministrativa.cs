/*
 * Sends an administrative TEF operation and prints any receipt it returns. Enviar wraps an
 * anonymous payload, carrying only the MostrarMensagemOperador flag, with the stored type, company
 * tax id and sub-acquiring data. It sends the request with the stored token and directory and
 * waits synchronously. An error text in the reply becomes a RegraDeNegocioException. Otherwise,
 * when at least one receipt copy has text, both copies are handed to Impressao.
 */
#region Using
using System.Collections.Generic;
using System.Text;
using System.Web.UI;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades;
using Jalritor.ERP.Dominio.SignalR;
using Jalritor.Util.UI.Mensagens.Exception;
#endregion
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Operacoes
{
    internal class TransacaoAdministrativa
    {
        #region Propriedade
        private readonly TransacaoTEFParametrosControle _parametros;
        #endregion
        #region Construtor
        public TransacaoAdministrativa(TransacaoTEFParametrosControle parametros)
        {
            _parametros = parametros;
        }
        #endregion
        #region Métodos
        public string Enviar(UpdatePanel upp, bool mostrarMensagemOperador)
        {
            var retorno = string.Empty;

            // The anonymous object is the whole inner payload, so the flag is the only data this
            // operation sends.
            var parametros = new ParametrosTransacaoTEF(TipoTransacao.Administrativa, Evvavex.Serialization.Json.JsonHelper.SerializeObject(new { MostrarMensagemOperador = mostrarMensagemOperador }), _parametros.TipoTEF, _parametros.CNPJEmpresa, _parametros.InformacoesSubAdquirencia);

            var json = Evvavex.Serialization.Json.JsonHelper.SerializeObject(parametros);

            var resultado = new GerenciadorComunicacaoWeb(null).TransacaoTef(json, _parametros.Token, _parametros.Diretorio, 0).GetAwaiter().GetResult();

            if (!string.IsNullOrEmpty(resultado.Erro))
                throw new RegraDeNegocioException(resultado.Erro);

            var transacaoTEFRetorno = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<TransacaoTEFRetorno>(resultado.Conteudo);

            // If either copy has text, both are printed, and a null copy is passed as just a line
            // break, since AppendLine on null appends only the newline.
            if (!string.IsNullOrWhiteSpace(transacaoTEFRetorno.Via_1) ||
                !string.IsNullOrWhiteSpace(transacaoTEFRetorno.Via_2))
            {
                var listCupom = new List<string>();

                var cupom1 = new StringBuilder();
                var cupom2 = new StringBuilder();

                cupom1.AppendLine(transacaoTEFRetorno.Via_1);
                cupom2.AppendLine(transacaoTEFRetorno.Via_2);

                listCupom.Add(cupom1.ToString());
                listCupom.Add(cupom2.ToString());

                // Printing may go to the configured printer or to the page through upp, as
                // Impressao decides.
                new Impressao(_parametros, null).ImprimirComprovante(listCupom, upp);
            }

            return retorno;
        }
        #endregion
    }
}
