/*
 * Holds the display and threshold settings for one column of an indicator's SQL query result, with
 * no behaviour of its own.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.ParametrosConsultaSQL.Entidades
{
    public class MV_IndicadorParametroConsultaSQL
    {
        public bool Editar { get; set; }
        public int Cod { get; set; }
        public int? CodIndicadoresNew { get; set; }
        public int? CodUsuarios { get; set; }
        public string AliasColuna { get; set; }
        public string AliasLimiar { get; set; }
        public string CabecalhoColuna { get; set; }
        public string Formato { get; set; }
        public int CasasDecimais { get; set; }
        public int TamanhoFonte { get; set; }
        public TipoSQLConsulta TipoParametro { get; set; }
        public TipoSQLConsulta? TipoParametroAliasLimiar { get; set; }
        public AlinhamentoColunaSQLConsulta AlinhamentoColuna { get; set; }
        /// <summary>
        /// There are three cell colours: one for the lower threshold, one for normal cells and one
        /// for the upper threshold.
        /// </summary>
        public string CorCelulaLimiarInferior { get; set; }
        public string CorCelula { get; set; }
        public string CorCelulaLimiarSuperior { get; set; }
        /// <summary>
        /// Each threshold is kept as three nullable pairs (number, date, text). The class itself
        /// does not enforce that only the pair matching TipoParametro or TipoParametroAliasLimiar
        /// is filled.
        /// </summary>
        public decimal? LimiarInferiorNumero { get; set; }
        public decimal? LimiarSuperiorNumero { get; set; }
        public DateTime? LimiarInferiorData { get; set; }
        public DateTime? LimiarSuperiorData { get; set; }
        public string LimiarInferiorTexto { get; set; }
        public string LimiarSuperiorTexto { get; set; }
        public Pintar? Pintar { get; set; }
        public string EnderecoLink { get; set; }
        /// <summary>
        /// Column position among the query's columns. Nothing here keeps it unique or contiguous.
        /// </summary>
        public int OrdemColuna { get; set; }
        public TAB_IndicadoresNew TAB_IndicadoresNew { get; set; }
        public int? Rodape { get; set; }
        public bool NaoConsiderarZeroMediaRodape { get; set; }
    }
}
