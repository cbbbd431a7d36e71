/*
 * Holds the settings of a single-value indicator, which MontaGrafico.MontaGraficoValor reads: it
 * sums ListaDados into the shown value, compares a threshold sum with LimiarInferior first and
 * LimiarSuperior second, and swaps in that threshold's colours, keeping the normal ones where a
 * threshold colour is null.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades
{
    /// <summary>
    /// A single-value indicator: the value with its prefix and suffix, and the font and
    /// background colours it takes below the lower and above the upper threshold.
    /// </summary>
    public class GraficoValor
    {
        public GraficoValor()
        {
            // Starting with an empty list makes the sum 0 rather than failing when no data was
            // added.
            ListaDados = new List<Dados>();
        }

        public string Titulo { get; set; }
        public Apresentacao Apresentacao { get; set; }
        public List<Dados> ListaDados { get; set; }
        /// <summary>
        /// Null means 2 places: 1234.5 with null shows as 1.234,50.
        /// </summary>
        public int? CasasDecimais { get; set; }
        public string Prefixo { get; set; }
        public string Sufixo { get; set; }
        public byte TamanhoDaFontePrefixo { get; set; }
        public byte TamanhoDaFonte { get; set; }
        public byte TamanhoDaFonteSufixo { get; set; }
        public string CorDaFonte { get; set; }
        public string CorDaFonteTitulo { get; set; }
        public string CorBackGround { get; set; }
        public decimal? LimiarInferior { get; set; }
        public decimal? LimiarSuperior { get; set; }
        public string CorDaFonteLimiarInferior { get; set; }
        public string CorDaFonteLimiarSuperior { get; set; }
        public string CorBackGroundLimiarInferior { get; set; }
        public string CorBackGroundLimiarSuperior { get; set; }
        /// <summary>
        /// When blank, the summed values themselves are compared with the thresholds; otherwise the
        /// summed ValorLimiar of the items is.
        /// </summary>
        public string AliasLimiarIndicador { get; set; }
        public int? TipoValor { get; set; }
        public FormatoApresentacaoValor? FormatoApresentacaoValor { get; set; }
    }
}
