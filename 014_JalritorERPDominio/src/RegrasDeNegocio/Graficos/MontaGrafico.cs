// Plain stand-in for the dashboard's chart renderer (the charting components of the web host are
// not to be had here): each indicator is written as simple HTML, a table of its points or its
// value, with the colours and thresholds the indicator sets. No script, no drawing.
using System;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Text;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos
{
    public class MontaGrafico
    {
        private static readonly CultureInfo _cultura = new CultureInfo("pt-BR");

        private static string Texto(string valor) => WebUtility.HtmlEncode(valor ?? string.Empty);

        /// <summary>
        /// Column, bar, area, line, pie and donut charts: one row per point (grouping, value, goal).
        /// </summary>
        public string MontaGraficoColuna(GraficoColuna grafico, Indicadores.FonteDados fonteDados)
        {
            var html = new StringBuilder();
            html.AppendFormat("<div class=\"indicador grafico-{0}\" style=\"width:{1};height:{2};color:{3}\">",
                grafico.Apresentacao.ToString().ToLowerInvariant(), grafico.Width, grafico.Height, grafico.CorDasFontes);
            html.AppendFormat("<h4 style=\"color:{0}\">{1}</h4>", grafico.CorDaFonteTitulo, Texto(grafico.Titulo));
            html.AppendFormat("<table><thead><tr><th>{0}</th><th>Valor</th><th>Meta</th></tr></thead><tbody>", Texto(grafico.DescricaoAgrupamento));
            foreach (var dado in grafico.ListaDados)
                html.AppendFormat("<tr><td>{0}</td><td>{1}</td><td>{2}</td></tr>", Texto(dado.Agrupamento),
                    Formata(dado.Valor, grafico.Formatacao), Formata(dado.Meta, grafico.Formatacao));
            html.Append("</tbody></table></div>");
            return html.ToString();
        }

        /// <summary>
        /// A single value: the sum of the points, with the colours of the threshold it crosses
        /// (below the lower one or above the upper one). The background used is handed back.
        /// </summary>
        public string MontaGraficoValor(GraficoValor grafico, ref string padraoCorFundo)
        {
            var valor = grafico.ListaDados.Sum(x => x.Valor);
            var limiar = string.IsNullOrWhiteSpace(grafico.AliasLimiarIndicador) ? valor : grafico.ListaDados.Sum(x => x.ValorLimiar);
            var corFonte = grafico.CorDaFonte;
            var corFundo = grafico.CorBackGround;

            if (grafico.LimiarInferior.HasValue && limiar < grafico.LimiarInferior.Value)
            {
                corFonte = grafico.CorDaFonteLimiarInferior ?? corFonte;
                corFundo = grafico.CorBackGroundLimiarInferior ?? corFundo;
            }
            else if (grafico.LimiarSuperior.HasValue && limiar > grafico.LimiarSuperior.Value)
            {
                corFonte = grafico.CorDaFonteLimiarSuperior ?? corFonte;
                corFundo = grafico.CorBackGroundLimiarSuperior ?? corFundo;
            }

            padraoCorFundo = corFundo;
            var casas = grafico.CasasDecimais.GetValueOrDefault(2);

            return string.Format("<div class=\"indicador grafico-valor\" style=\"background-color:{0};color:{1}\"><h4 style=\"color:{2}\">{3}</h4>"
                + "<span style=\"font-size:{4}px\">{5}</span><span style=\"font-size:{6}px\">{7}</span><span style=\"font-size:{8}px\">{9}</span></div>",
                corFundo, corFonte, grafico.CorDaFonteTitulo, Texto(grafico.Titulo),
                grafico.TamanhoDaFontePrefixo, Texto(grafico.Prefixo),
                grafico.TamanhoDaFonte, valor.ToString("N" + casas, _cultura),
                grafico.TamanhoDaFonteSufixo, Texto(grafico.Sufixo));
        }

        /// <summary>
        /// The rows of a table indicator. A row whose threshold column (AliasLimiarLinha) is below the
        /// lower or above the upper threshold takes that threshold's colour, else the row colour.
        /// </summary>
        public string MontaGraficoTabela(GraficoTabela grafico, Skin.TipoLayoutEnum tipoLayout)
        {
            var html = new StringBuilder();
            var dados = grafico.Dados ?? new DataTable();
            html.AppendFormat("<div class=\"indicador grafico-tabela {0}\" style=\"height:{1}px\">", tipoLayout == Skin.TipoLayoutEnum.Dark ? "dark" : "light", grafico.Height);
            html.AppendFormat("<h4 style=\"color:{0}\">{1}</h4><table><thead><tr>", grafico.CorDaFonteTitulo, Texto(grafico.Titulo));
            foreach (DataColumn coluna in dados.Columns)
                html.AppendFormat("<th>{0}</th>", Texto(coluna.ColumnName));
            html.Append("</tr></thead><tbody>");

            foreach (DataRow linha in dados.Rows)
            {
                html.AppendFormat("<tr style=\"background-color:{0}\">", CorDaLinha(grafico, linha));
                foreach (DataColumn coluna in dados.Columns)
                    html.AppendFormat("<td>{0}</td>", Texto(Convert.ToString(linha[coluna], _cultura)));
                html.Append("</tr>");
            }

            html.Append("</tbody></table></div>");
            return html.ToString();
        }

        /// <summary>
        /// A map: its element, start point and zoom, and one marker line per marker.
        /// </summary>
        public string MontaGraficoMapa(GraficoMapa grafico)
        {
            var html = new StringBuilder();
            html.AppendFormat(CultureInfo.InvariantCulture, "<div id=\"{0}\" class=\"indicador grafico-mapa\" data-lat=\"{1}\" data-lng=\"{2}\" data-zoom=\"{3}\"><ul>",
                Texto(grafico.IdComponenteMapa), grafico.LatitudeInicial, grafico.LongitudeInicial, grafico.ZoomInicial);
            foreach (var marcador in grafico.Marcadores)
                html.AppendFormat(CultureInfo.InvariantCulture, "<li data-lat=\"{0}\" data-lng=\"{1}\">{2}</li>", marcador.Lat, marcador.Lng, Texto(marcador.Info));
            html.Append("</ul></div>");
            return html.ToString();
        }

        private static string Formata(decimal valor, string formatacao)
        {
            return string.IsNullOrWhiteSpace(formatacao) ? valor.ToString(_cultura) : valor.ToString(formatacao.Replace("R$ ", string.Empty), _cultura);
        }

        private static string CorDaLinha(GraficoTabela grafico, DataRow linha)
        {
            if (string.IsNullOrWhiteSpace(grafico.AliasLimiarLinha) || !linha.Table.Columns.Contains(grafico.AliasLimiarLinha) || linha[grafico.AliasLimiarLinha] == DBNull.Value)
                return grafico.CorLimiarLinha;

            var valor = linha[grafico.AliasLimiarLinha];
            if (valor is DateTime data)
            {
                if (grafico.LimiarInferiorDataLinha.HasValue && data < grafico.LimiarInferiorDataLinha.Value) return grafico.CorLimiarInferiorLinha;
                if (grafico.LimiarSuperiorDataLinha.HasValue && data > grafico.LimiarSuperiorDataLinha.Value) return grafico.CorLimiarSuperiorLinha;
                return grafico.CorLimiarLinha;
            }

            decimal numero;
            if (!decimal.TryParse(Convert.ToString(valor, _cultura), NumberStyles.Any, _cultura, out numero))
                return grafico.CorLimiarLinha;
            if (grafico.LimiarInferiorNumeroLinha.HasValue && numero < grafico.LimiarInferiorNumeroLinha.Value) return grafico.CorLimiarInferiorLinha;
            if (grafico.LimiarSuperiorNumeroLinha.HasValue && numero > grafico.LimiarSuperiorNumeroLinha.Value) return grafico.CorLimiarSuperiorLinha;
            return grafico.CorLimiarLinha;
        }
    }
}
