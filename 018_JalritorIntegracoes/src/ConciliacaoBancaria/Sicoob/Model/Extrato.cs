/*
 * JSON shapes read by the Sicoob integration: the statement wrapper, the token reply whose
 * access_token becomes the bearer token, and the error body whose error text becomes the exception
 * message.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ConciliacaoBancaria.Sicoob.Model
{
    internal class Extrato
    {
        public Resultado resultado { get; set; }
    }
    internal class Token
    {
        public string access_token { get; set; }
    }
    internal class Erro
    {
        public string error { get; set; }
    }
    /// <summary>
    /// One statement entry; the converter reads dataLote, valor, numeroDocumento, descricao and
    /// tipo, with valor holding a dot decimal separator.
    /// </summary>
    internal class Transacao
    {
        public string data { get; set; }
        public string descricao { get; set; }
        public string valor { get; set; }
        public string descInfComplementar { get; set; }
        public string cpfCnpj { get; set; }
        public string dataLote { get; set; }
        public string numeroDocumento { get; set; }
        public string tipo { get; set; }
    }

    internal class Resultado
    {
        /// <summary>
        /// Starts transacoes empty, so when the deserializer keeps this list, a result without
        /// transactions converts to zero rows.
        /// </summary>
        public Resultado()
        {
            transacoes = new List<Transacao>();
        }

        public string saldoAnterior { get; set; }
        public string saldoAtual { get; set; }
        public string saldoBloqueado { get; set; }
        public string saldoBloqueioJudicial { get; set; }
        public string saldoBloqueioJudicialAnterior { get; set; }
        public string saldoLimite { get; set; }
        public List<Transacao> transacoes { get; set; }
    }
}
