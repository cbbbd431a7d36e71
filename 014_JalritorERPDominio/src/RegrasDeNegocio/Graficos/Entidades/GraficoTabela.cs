using System;
using System.Collections.Generic;
using System.Data;
using Apresentacao = Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Apresentacao;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades
{
    /// <summary>
    /// A table indicator: its rows, the columns the indicator shows (in column order) and the
    /// thresholds that colour a row by the value of one of its columns.
    /// </summary>
    public class GraficoTabela
    {
        public string Titulo { get; set; }
        public DataTable Dados { get; set; }
        public List<TAB_IndicadoresNewParametrosConsultaSQL> Parametros { get; set; }
        public Apresentacao Apresentacao { get; set; }
        public int Height { get; set; }
        public string CorDaFonteTitulo { get; set; }
        public string AliasLimiarLinha { get; set; }
        public decimal? LimiarSuperiorNumeroLinha { get; set; }
        public decimal? LimiarInferiorNumeroLinha { get; set; }
        public DateTime? LimiarSuperiorDataLinha { get; set; }
        public DateTime? LimiarInferiorDataLinha { get; set; }
        public string CorLimiarSuperiorLinha { get; set; }
        public string CorLimiarInferiorLinha { get; set; }
        public string CorLimiarLinha { get; set; }
        public int? TipoIndicadorValor { get; set; }
    }
}
