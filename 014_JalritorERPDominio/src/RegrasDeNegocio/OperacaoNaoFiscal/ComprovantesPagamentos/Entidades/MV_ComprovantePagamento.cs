/*
 * Carries Cod, operation code, Valor and FormaPagamento into GravarComprovantePagamento; Editar,
 * which JSON skips, selects update instead of insert.
 */
using Newtonsoft.Json;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.OperacaoNaoFiscal.ComprovantesPagamentos.Entidades
{
    public class MV_ComprovantePagamento
    {
        [JsonIgnore]
        public bool Editar { get; set; }
        public int Cod { get; set; }
        public int CodOperacaoNaoFiscal { get; set; }
        public decimal Valor { get; set; }
        public int FormaPagamento { get; set; }
    }
}
