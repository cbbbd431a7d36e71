/*
 * Response container: an odatacontext string plus a list of Value records.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ConciliadorasCartoes.Conciltec.Model
{
    internal class ConsultaPagamentoResponse
    {
        public string odatacontext { get; set; }

        public List<Value> value { get; set; }
    }
}
