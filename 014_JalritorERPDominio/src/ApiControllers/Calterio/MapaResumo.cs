/*
 * Holds one summary record per ECF and reduction Z number for JSON output: counters, fiscal and
 * ISSQN totals, grand total, and the sending state with its file name, receipt number and return
 * message. As in the stock record, every DateTime is hidden from JSON and exposed as a string
 * formatted by Data, so callers fill the underscore properties and readers see text.
 */
using Newtonsoft.Json;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using Evvavex.Util;
using Jalritor.Util;
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
	class MapaResumo
	{
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int Ordem { get; set; }

        public decimal? ValorAcrescimos { get; set; }
        public decimal? ValorCancelamentos { get; set; }
        public int? ContadorOrdemOperacao { get; set; }
        /// <summary>
        /// Unlike most counters here, this is non-nullable and serializes as zero when never set.
        /// </summary>
        public int NumeroReducaoZ { get; set; }
        public int? ContadorReinicioOperacao { get; set; }
        public int? COOFinal { get; set; }
        public int? COOInicial { get; set; }
        [JsonIgnore]
        public DateTime? _DataEmissaoReducaoZ { get; set; }
        public String DataEmissaoReducaoZ
        {
            get { return _DataEmissaoReducaoZ.Data(); }
        }
        /// <summary>
        /// Serialized directly as a TimeSpan, not through Data like the dates around it.
        /// </summary>
        public TimeSpan? HoraEmissaoReducaoZ { get; set; }
        [JsonIgnore]
        public DateTime _DataMovimentoECF { get; set; }
        public String DataMovimentoECF
        {
            get { return _DataMovimentoECF.Data(); }
        }
        /// <summary>
        /// Monetary fields are nullable, so an absent total stays null in the JSON instead of
        /// becoming zero.
        /// </summary>
        public decimal? ValorDescontos { get; set; }
        [JsonIgnore]
        public DateTime? _DataInsercao { get; set; }
        public String DataInsercao
        {
            get { return _DataInsercao.Data(); }
        }
        public decimal? GTFinal { get; set; }
        public decimal? ValorIsentos { get; set; }
        public decimal? ValorAcrescimosISSQN { get; set; }
        public decimal? ValorCancelamentosISSQN { get; set; }
        public decimal? ValorDescontosISSQN { get; set; }
        public decimal? ValorIsentoISSQN { get; set; }
        public decimal? ValorNaoIncidenciaISSQN { get; set; }
        public decimal? ValorSubstituicaoTributariaISS { get; set; }
        public int? NumeroMapa { get; set; }
        public decimal? ValorNaoIncidencia { get; set; }
        public decimal? ValorOperacoesNaoFiscais { get; set; }
        public decimal? ValorSubstituicaoTributaria { get; set; }
        public decimal? VendaBrutaDia { get; set; }
        public int CodECF { get; set; }
        [JsonIgnore]
        public DateTime? _DataEnvioFisco { get; set; }
        public String DataEnvioFisco
        {
            get { return _DataEnvioFisco.Data(); }
        }
        public String ArquivoBlocoXReducaoZ { get; set; }
        public String NomeArquivoMapaResumo { get; set; }
        public String NumeroRecibo { get; set; }
        public String MensagemRetorno { get; set; }
        public StatusEnvioMapaResumo StatusEnvio { get; set; }        
    }
}
