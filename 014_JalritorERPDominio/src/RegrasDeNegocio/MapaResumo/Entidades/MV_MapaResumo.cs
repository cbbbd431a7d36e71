/*
 * Flat data holder for one map-summary record, with Z-reduction counters, fiscal totals and the
 * state of sending it to the tax authority. GravarMapaResumo.Gravar copies each property except
 * Cod onto a paf_TAB_MapaResumo entity. A new property here is not stored unless a matching
 * assignment is added there. The non-nullable members CodEmpresas, Ordem, NumeroReducaoZ,
 * DataMovimentoECF and CodECF are never null. If left unset they hold zero or DateTime.MinValue
 * and are stored as such.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MapaResumo.Entidades
{
    public class MV_MapaResumo
    {
        /// <summary>
        /// Read only when editing, to find the stored row. It is not copied onto the entity.
        /// </summary>
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int Ordem { get; set; }
        public decimal? ValorAcrescimos { get; set; }
        public decimal? ValorCancelamentos { get; set; }
        public int? ContadorOrdemOperacao { get; set; }
        public int NumeroReducaoZ { get; set; }
        public int? ContadorReinicioOperacao { get; set; }
        public int? COOFinal { get; set; }
        public int? COOInicial { get; set; }
        public DateTime? DataEmissaoReducaoZ { get; set; }
        /// <summary>
        /// Holds the time of day apart from DataEmissaoReducaoZ, and each one can be null on its
        /// own.
        /// </summary>
        public TimeSpan? HoraEmissaoReducaoZ { get; set; }
        public DateTime DataMovimentoECF { get; set; }
        public decimal? ValorDescontos { get; set; }
        public DateTime? DataInsercao { get; set; }
        public decimal? GTFinal { get; set; }
        public decimal? ValorIsentos { get; set; }
        public decimal? ValorAcrescimosISSQN { get; set; }
        public decimal? ValorCancelamentosISSQN { get; set; }
        public decimal? ValorDescontosISSQN { get; set; }
        public decimal? ValorIsentoISSQN { get; set; }
        public decimal? ValorNaoIncidenciaISSQN { get; set; }
        public decimal? ValorSubstituicaoTributariaISSQN { get; set; }
        public int? NumeroMapa { get; set; }
        public decimal? ValorNaoIncidencia { get; set; }
        public decimal? ValorOperacoesNaoFiscais { get; set; }
        public decimal? ValorSubstituicaoTributaria { get; set; }
        public decimal? VendaBrutaDia { get; set; }
        public int CodECF { get; set; }
        public DateTime? DataEnvioFisco { get; set; }
        public string ArquivoBlocoXReducaoZ { get; set; }
        public string NomeArquivoMapaResumo { get; set; }

        public string NumeroRecibo { get; set; }
        public string MensagemRetorno { get; set; }
        /// <summary>
        /// The enum type comes from the ModelPAF namespace, so it matches the entity's StatusEnvio
        /// directly.
        /// </summary>
        public StatusEnvioMapaResumo StatusEnvio { get; set; }
    }
}
