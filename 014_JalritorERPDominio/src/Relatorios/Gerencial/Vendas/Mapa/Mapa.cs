/*
 * Produces a sales map. After checking both dates it runs the sales SQL from
 * Vendas.RetornaSQLVenda, groups the rows by city and looks up which cities hold the companies
 * found in the rows. The map's coordinates come from the first company's record. Each city with
 * stored or newly geolocated coordinates becomes a marker whose popup lists its client rows and
 * its share of total net revenue. Cities whose geolocation throws are collected by name in the
 * returned Erros text. The finished map is passed to GoogleMapsJs.Gerar before the total and
 * errors are returned.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Cidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Mapa.ModelView;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Mapa
{
    public class Mapa
    {
        DataBaseEntities _db = null;

        public Mapa(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Throws RegraDeNegocioException when the period is missing or the query returns no rows.
        /// Geolocation failures do not throw; they end up in Erros.
        /// </summary>
        public MV_DadosRetorno MontaMapa(MV_FiltrosConsultas filtros, string divIDMapa)
        {
            string SQL = string.Empty;
            MV_DadosRetorno retorno = new MV_DadosRetorno();
            List<MV_ConsultaDados> dadosCidade;
            Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Vendas vendasFunc = new Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Vendas(_db);
            decimal? Lat;
            decimal? Lng;
            string errorMessage = string.Empty;
            decimal faturamentototal = 0;
            decimal percentual = 0;
            string detalheCidade = string.Empty;
            decimal total = 0;
            int codEmpresa = 0;

            if (string.IsNullOrEmpty(filtros.DataInicial) || string.IsNullOrEmpty(filtros.DataFinal))
                throw new RegraDeNegocioException("Período não informado.").asError();

            SQL = vendasFunc.RetornaSQLVenda(filtros);

            var ConsultaDados = _db.Database.SqlQuery<MV_ConsultaDados>(SQL).ToList();

            // Cities are grouped by the full key, including the stored coordinate strings, and
            // each group keeps the CodCidades of its first row. Rows are matched to their city
            // later only by that CodCidades.
            var cidades = (from it in ConsultaDados
                           group it by new
                           {
                               it.CodCidadeIBGE,
                               it.Cidade,
                               it.Estado,
                               it.Lat,
                               it.Lng
                           }).Select(g => new MV_Cidades
                           {
                               CodCidadeIBGE = g.Key.CodCidadeIBGE,
                               Cidade = g.Key.Cidade,
                               Estado = g.Key.Estado,
                               Lat = g.Key.Lat,
                               Lng = g.Key.Lng,
                               CodCidades = g.Select(x => x.CodCidades).FirstOrDefault()
                           }).ToList();

            // Only the first distinct company code places the map, while all of the codes feed the
            // company-city query.
            var empresas = (from it in ConsultaDados select it.CodEmpresas).Distinct().ToList();

            if (empresas.Count > 0)
                codEmpresa = empresas[0];
            else
                throw new RegraDeNegocioException(@"Não foram encontradas vendas com os filtros selecionados, não foi possível gerar o mapa.");

            // Lists the TAB_Cidades codes of the cities where these companies are, with the codes
            // joined as "3,7" for companies 3 and 7. A marker in one of these cities gets the blue
            // icon.
            var cidadesEmpresas = _db.Database.SqlQuery<MV_CidadesEmpresas>(RetornaCidadesEmpresas(string.Join(",", empresas))).ToList();

            Maps MapaEntidade = new Maps();
            Marker MarkerEntidade = null;

            List<TAB_Cidades> Empresas;

            // This second check throws the same message when the first company code is zero or
            // negative.
            if (codEmpresa > 0)
            {
                Empresas = new PesquisarCidades().GetCidadesEmpresas(x => x.Cod == codEmpresa);

                MapaEntidade.DivId = "map";
                // The map's coordinates are taken from the first record that GetCidadesEmpresas
                // returns for that company.
                MapaEntidade.Lat = Evvavex.Util.ConversorHelper.Decimal(Empresas.First().Lat);
                MapaEntidade.Lng = Evvavex.Util.ConversorHelper.Decimal(Empresas.First().Lng);
            }
            else
                throw new RegraDeNegocioException(@"Não foram encontradas vendas com os filtros selecionados, não foi possível gerar o mapa.");

            // The total net value across every row, used as the denominator for each city's
            // percentage.
            if (ConsultaDados.Count > 0)
                faturamentototal = ConsultaDados.Sum(x => x.ValorLiquido);

            foreach (var cidade in cidades)
            {
                detalheCidade = "";
                total = 0;
                dadosCidade = ConsultaDados.Where(x => x.CodCidades == cidade.CodCidades).ToList();

                // Each row adds one HTML table line with the HTML-encoded client name and its net
                // value formatted with two decimals, and adds that value to the city total.
                for (int i = 0; i <= dadosCidade.Count - 1; i++)
                {
                    detalheCidade += "<tr><td>" + HttpUtility.HtmlEncode(dadosCidade[i].Cliente) + "</td><td align='right'>" + Evvavex.Util.FormatHelper.Valor(dadosCidade[i].ValorLiquido, 2, 2) + "</td></tr>";
                    total += dadosCidade[i].ValorLiquido;
                }

                // The share is a percentage of the overall total, e.g. 250 of 1000 gives 25, shown
                // later as 25.000. An overall total of zero yields 0 instead of dividing.
                percentual = faturamentototal != 0 ? total / faturamentototal * 100 : 0;

                #region Geolocalizar Cidade

                Lat = null;
                Lng = null;

                // Coordinates already stored for the city are used directly. Otherwise Google
                // geolocation is called and the result is saved back to the city, so later runs
                // skip the lookup.
                if (!string.IsNullOrEmpty(cidade.Lat) && !string.IsNullOrEmpty(cidade.Lng))
                {
                    Lat = Evvavex.Util.ConversorHelper.Decimal(cidade.Lat);
                    Lng = Evvavex.Util.ConversorHelper.Decimal(cidade.Lng);
                }
                else
                {
                    try
                    {
                        GoogleHelper.Geolocalizacao(cidade.CodCidadeIBGE, cidade.Cidade, cidade.Estado, ref Lat, ref Lng);
                        new ERP.Dominio.RegrasDeNegocio.Cidades.AtualizaLatitudeLongitudeCidade(_db).AtualizaLatitudeLongitude(cidade.CodCidades, Lat.ToString(), Lng.ToString());
                    }
                    catch (RegraDeNegocioException)
                    {
                        // Failed cities are listed in upper case and separated by commas, e.g.
                        // RECIFE, NATAL. Such a city still gets a marker only if Lat and Lng were
                        // both set before the failure.
                        if (!string.IsNullOrEmpty(errorMessage))
                            errorMessage += ", " + cidade.Cidade.ToUpper();
                        else
                            errorMessage = cidade.Cidade.ToUpper();
                    }
                    catch (Exception)
                    {
                        if (!string.IsNullOrEmpty(errorMessage))
                            errorMessage += ", " + cidade.Cidade.ToUpper();
                        else
                            errorMessage = cidade.Cidade.ToUpper();
                    }
                }

                // A marker is added only when both coordinates are known.
                if (Lat.HasValue & Lng.HasValue)
                {
                    MarkerEntidade = new Marker();
                    MarkerEntidade.Lat = Evvavex.Util.ConversorHelper.Decimal(Lat);
                    MarkerEntidade.Lng = Evvavex.Util.ConversorHelper.Decimal(Lng);

                    if (cidadesEmpresas.Where(x => x.CodCidadesEmpresas == cidade.CodCidades).Count() > 0)
                        MarkerEntidade.Icon = "./IMG/map_blue.png";
                    else
                        MarkerEntidade.Icon = "./IMG/map_green.png";

                    // The popup shows the city, the state and the percentage, followed by the
                    // client rows built above.
                    MarkerEntidade.Info = "<div style=\"min-height:50px; max-height:300px; overflow: auto; min-width: 200px\"><Table cssclass='linkMenu' style='font-size: 10px;'>"
                        + @"<tr><td>" + HttpUtility.HtmlEncode(cidade.Cidade) + "-" + HttpUtility.HtmlEncode(cidade.Estado) + "</td><td align='right'>" + percentual.ToString("0.000") + @"%</td></tr>"
                        + detalheCidade
                        + @"</table></div>";

                    MapaEntidade.Markers.Add(MarkerEntidade);
                }

                #endregion
            }

            // Gerar runs once, after every marker has been added.
            new GoogleMapsJs().Gerar(MapaEntidade);

            retorno.FaturamentoTotal = faturamentototal;
            retorno.Erros = errorMessage;

            return retorno;
        }

        /// <summary>
        /// Builds the query behind cidadesEmpresas. codigosEmpresas is a comma-separated list of
        /// integer codes placed inside the IN clause.
        /// </summary>
        string RetornaCidadesEmpresas(string codigosEmpresas)
        {
            string sql = string.Empty;

            sql = " SELECT cid.Cod as CodCidadesEmpresas " + Environment.NewLine;
            sql += " FROM TAB_Cidades cid, Tab_Empresas emp " + Environment.NewLine;
            sql += " WHERE cid.Cod = emp.CodCidades " + Environment.NewLine;
            sql += " AND emp.cod in (" + codigosEmpresas + ") " + Environment.NewLine;

            return sql;
        }


    }
}
