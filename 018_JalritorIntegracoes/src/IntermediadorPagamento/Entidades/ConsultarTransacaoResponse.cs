/*
 * One transaction from a query: when it happened, its description, its value and fee, its id and
 * the operation type.
 */
using System;

namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    public class ConsultarTransacaoResponse
    {
        public DateTime Data { get; set; }
        public string Historico { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorTarifa { get; set; }
        public int IDTransacao { get; set; }
        public TipoDeOperacao TipoOperacao { get; set; }
    }
}
