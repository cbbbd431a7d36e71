/*
 * Input for GravarOperacaoNaoFiscal: the operation's ECF and document-type codes, print end date
 * and time, four optional counters and its list of payment entries.
 */
using Newtonsoft.Json;
using Jalritor.ERP.Dominio.RegrasDeNegocio.OperacaoNaoFiscal.ComprovantesPagamentos.Entidades;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.OperacaoNaoFiscal.Entidades
{
    public class MV_OperacaoNaoFiscal
    {
        [JsonIgnore]
        public bool Editar { get; set; }
        public int Cod { get; set; }
        public int CodECF { get; set; }
        public int CodECFTipoDocumento { get; set; }
        public DateTime DataFinalImpressao { get; set; }
        public TimeSpan HoraFinalImpressao { get; set; }
        public int? ContadorOrdemOperacao { get; set; }
        public int? ContadorGeralOperacaoNaoFiscal { get; set; }
        public int? ContadorGeralRelatorioGerencial { get; set; }
        public int? ContadorComprovanteCreditoDebito { get; set; }
        /// <summary>
        /// Must be non-null when passed to GravarOperacaoNaoFiscal.Gravar, which loops over it
        /// without a check; an empty list stores no entries.
        /// </summary>
        public List<MV_ComprovantePagamento> ComprovantesPagamentos { get; set; }
    }
}
