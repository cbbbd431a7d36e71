using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // Columns of the sales tax calculation (RegrasDeNegocio/Impostos) and of the query of notes
    // addressed to the company (RegrasDeNegocio/NFe/NotasDestinadas).
    public partial class TAB_Empresas
    {
        /// <summary>0 (or null) marks the company as an IPI contributor.</summary>
        public byte? ContribuinteIPI { get; set; }
        public bool? OptanteROTST { get; set; }
        /// <summary>Tax regime code (1 Simples Nacional, 2 Simples with excess, 3 normal).</summary>
        public byte? CRT { get; set; }
        public byte? IncluirFreteBaseCalculoPisCofins { get; set; }
        public byte? IncluirIPIBaseCalculoPisCofins { get; set; }
        public bool IncluirDespesasAcessoriasBaseCalculoPISCofins { get; set; }
        public byte? NaoIncluirValorFreteBaseICMS { get; set; }
        public bool? DiminuirValorICMSBaseCalculoPisCofinsEntrada { get; set; }
        public bool? DiminuirValorICMSBaseCalculoPisCofinsSaida { get; set; }
        public bool? DiminuirFCPIcmsBaseCalculoPisCofinsSaida { get; set; }
        public decimal? ValorIRRFDispensadoRetencao { get; set; }
        public decimal? ValorPisCofinsCSLLDispensadoRetencao { get; set; }

        /// <summary>NF-e environment: 1 production, 2 homologation; 0 or null not configured.</summary>
        public byte? TipoAmbienteNFE { get; set; }
        public int? UltimoNSUConsultaNotasDestinadas { get; set; }
        public DateTime? DataUltimaConsultaNotasDestinadas { get; set; }
        public DateTime? DataHoraUltimoConsumoIndevido { get; set; }
    }
}
