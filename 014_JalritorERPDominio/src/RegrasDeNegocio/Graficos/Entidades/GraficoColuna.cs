using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades
{
    /// <summary>
    /// A column, bar, area, line, pie or donut chart: its points, how the values are formatted
    /// and how it is laid out.
    /// </summary>
    public class GraficoColuna
    {
        public GraficoColuna()
        {
            ListaDados = new List<Dados>();
        }

        public string Titulo { get; set; }
        public Legenda Legenda { get; set; }
        public Apresentacao Apresentacao { get; set; }
        public string Tamanho { get; set; }
        public string CorDaFonteTitulo { get; set; }
        public string CorDasFontes { get; set; }
        public string DescricaoAgrupamento { get; set; }
        public string Formatacao { get; set; }
        public string Width { get; set; }
        public string Height { get; set; }
        public int GroupWidth { get; set; }
        public List<Dados> ListaDados { get; set; }
    }
}
