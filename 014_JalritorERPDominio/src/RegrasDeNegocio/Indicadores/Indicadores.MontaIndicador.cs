/*
 * Builds the output for one indicator and returns it as a string. It first finds the date grouping
 * type, the filter dates, the goals and the data rows. When the grouping is by date, the range is
 * split into periods and data and goals are summed per period. Otherwise the rows are trimmed by
 * the Top or percentage option, goals are matched by group code, and an "Outros" row may be added.
 * The resulting list then goes to the chart builder chosen by the presentation type.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
	public partial class Indicadores
	{

		private string MontaIndicador(TAB_IndicadoresNew indicador)
		{
			var tela = string.Empty;

			var fonteDados = indicador.FonteDados;
			var apresentacao = EnumHelper.RetornaEnum<Apresentacao>(indicador.Apresentacao);
			var dados = new List<Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades.Dados>();
			var codAgrupamento = string.Empty;

			// The date range must be resolved before the goals are read, because
			// RetornaMetasIndicador receives datasFiltro and tipoPeriodo and the later split by
			// period uses the same range.
			var tipoPeriodo = VerificaTipoDoAgrupamentoDeData(fonteDados, indicador.Agrupamento);
			var datasFiltro = RetornaDatasFiltroIndicador(indicador);
			var metas = RetornaMetasIndicador(indicador, datasFiltro, tipoPeriodo);
			var dadosDb = RetornaDadosIndicador(RetornaConsultaIndicador(indicador), indicador.AliasLimiarIndicador);

			if (VerificaAgrupamentoDeData(fonteDados, indicador.Agrupamento))
			{
				// The periods come from RetornaDatasFiltroMetas over the same range the goals were
				// loaded with, so each goal can fall into one of these periods.
				var datasMetas = RetornaDatasFiltroMetas(tipoPeriodo, datasFiltro.DataInicial, datasFiltro.DataFinal);

				foreach (var periodo in datasMetas.Periodos)
				{
					// Both bounds are inclusive. A data row counts when its DataEmissao lies in
					// the period, but a goal counts only when its whole range lies inside the
					// period.
					var dadosPeriodo = dadosDb.Where(x => x.DataEmissao >= periodo.Key && x.DataEmissao <= periodo.Value).ToList();
					var metasPeriodo = metas.Where(x => x.DataInicial >= periodo.Key && x.DataFinal <= periodo.Value).ToList();

					// Periods with neither data nor goals are left out of the chart. When there is
					// no data, the code and description are taken from the first goal.
					if (dadosPeriodo.Count > 0 || metasPeriodo.Count > 0)
						dados.Add(new Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades.Dados
						{
							CodAgrupamento = dadosPeriodo.Count > 0
								? dadosPeriodo.FirstOrDefault().CodAgrupamento
								: metasPeriodo.Count > 0 ? metasPeriodo.FirstOrDefault().Agrupamento : null,
							Agrupamento = dadosPeriodo.Count > 0
								? dadosPeriodo.FirstOrDefault().Agrupamento
								: metasPeriodo.Count > 0 ? RetornaDescricaoMeta(metasPeriodo.FirstOrDefault().Agrupamento, indicador.Agrupamento, fonteDados) : null,
							Valor = dadosPeriodo.Sum(x => x.Valor),
							Meta = metasPeriodo.Sum(x => x.Valor),
							Realizado = dadosPeriodo.Sum(x => x.Realizado),
							Informacao = dadosPeriodo.Sum(x => x.Valor).ToString()
						});
				}

				if (tipoPeriodo == TipoPeriodoData.DataAno)
				{
					dados = dados.OrderBy(r => r.CodAgrupamento).ToList();
				}
				else
				{
					// Pads one-digit parts so that text ordering matches numeric ordering. For
					// example, "3" becomes "03", which then sorts before "11".
					Func<string, string> completaComZero = parte => int.Parse(parte) < 10 ? "0" + parte : parte;

					if (tipoPeriodo == TipoPeriodoData.DataSemestre || tipoPeriodo == TipoPeriodoData.DataTrimestre
						|| tipoPeriodo == TipoPeriodoData.DataMes || tipoPeriodo == TipoPeriodoData.DataSemana)
					{
						// For codes with two parts the second part is the primary key. For
						// example, "5/2023" sorts by "2023" and then by "05".
						dados = dados
							.OrderBy(r => completaComZero(r.CodAgrupamento.Split('/')[1]))
							.ThenBy(r => completaComZero(r.CodAgrupamento.Split('/')[0]))
							.ToList();
					}
					else if (tipoPeriodo == TipoPeriodoData.DataDia)
					{
						// Day codes have three parts and are sorted by the third part, then the
						// second, then the first. Only the second and first parts are padded.
						dados = dados
							.OrderBy(r => r.CodAgrupamento.Split('/')[2])
							.ThenBy(r => completaComZero(r.CodAgrupamento.Split('/')[1]))
							.ThenBy(r => completaComZero(r.CodAgrupamento.Split('/')[0]))
							.ToList();
					}
				}
			}
			else
			{
				// A value above zero means a trimming option is set. Top keeps the N rows with the
				// largest Valor. Any other option keeps only the rows above a percentage of the
				// total.
				if (ConversorHelper.Int(indicador.AgrupamentoOpcao) > 0)
				{
					if (indicador.AgrupamentoOpcao == AgrupamentoOpcao.Top)
					{
						dados = dadosDb.OrderByDescending(list => list.Valor).Take(ConversorHelper.Int(indicador.AgrupamentoOpcaoValor)).ToList();
					}
					else
					{
						// For example, a total of 1000 with AgrupamentoOpcaoValor 5 gives a
						// threshold of 50, so only rows with Valor above 50 stay.
						var valorRepresentar = dadosDb.Sum(x => x.Valor) * (decimal)indicador.AgrupamentoOpcaoValor.GetValueOrDefault() / 100;
						dados = dadosDb.Where(list => list.Valor > valorRepresentar).ToList();
					}
				}
				else
				{
					dados = dadosDb;
				}

				foreach (var agrupamento in dados)
				{
					// Without goals the loop does nothing, and every row keeps the Meta it came
					// with.
					if (metas.Count <= 0)
						continue;

					// For notes and orders grouped by state, the row's code is turned into the
					// state enum's id before the lookup. Only this converted code is compared with
					// the goals' Agrupamento, and the row's own CodAgrupamento is not changed.
					codAgrupamento = agrupamento.CodAgrupamento;
					if (indicador.FonteDados == FonteDados.NotasQuantidade || indicador.FonteDados == FonteDados.NotasValor)
					{
						if (indicador.Agrupamento == (int)AgrupamentoIndicadorNotas.Estado)
						{
							var estado = EnumHelper.RetornaEnum<Jalritor.Util.EstadosBrasileiros>(agrupamento.CodAgrupamento);
							codAgrupamento = EnumHelper.RetornaIdDoEnumerado(estado).ToString();
						}
					}
					else if (indicador.FonteDados == FonteDados.PedidosQuantidade || indicador.FonteDados == FonteDados.PedidosValor)
					{
						if (indicador.Agrupamento == (int)AgrupamentoIndicadorPedidos.Estado)
						{
							var estado = EnumHelper.RetornaEnum<Jalritor.Util.EstadosBrasileiros>(agrupamento.CodAgrupamento);
							codAgrupamento = EnumHelper.RetornaIdDoEnumerado(estado).ToString();
						}
					}

					// A row's Meta is set only when at least one goal has a matching code. Several
					// matching goals are summed.
					var metasAgrupamento = metas.Where(meta => meta.Agrupamento == codAgrupamento).ToList();
					if (metasAgrupamento.Count > 0)
						agrupamento.Meta = metasAgrupamento.Sum(x => x.Valor);
				}

				if (indicador.AgrupamentoOpcao == AgrupamentoOpcao.Top)
				{
					// When Top asked for more rows than the data supplied, the free slots are
					// filled with goal-only groups. For example, Top 5 with 3 data rows leaves 2
					// slots, and those groups are added with Valor 0.
					var total = ConversorHelper.Int(indicador.AgrupamentoOpcaoValor) - dados.Count();
					if (total > 0)
					{
						// Codes are wrapped in quotes on both sides, so the match is by the whole
						// code. Goals whose code already has a row are excluded, and the rest are
						// grouped and summed by code.
						var metasOutrosResultados =
									metas
									.Where(x => !dados.Select(y => "'" + y.CodAgrupamento + "'").Contains("'" + x.Agrupamento + "'"))
									.GroupBy(g => g.Agrupamento)
									.Select(group => new Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades.Dados
									{
										CodAgrupamento = group.Key,
										Meta = group.Sum(x => x.Valor),
										Agrupamento = RetornaDescricaoMeta(group.Key, indicador.Agrupamento, fonteDados),
										Valor = 0
									})
									.ToList();

						if (metasOutrosResultados.Count > 0)
							dados.AddRange(metasOutrosResultados.Take(total));
					}
				}

				if (indicador.MostrarOutrosResultados == true)
				{
					// The goal remainder is all goals minus the goals already assigned to rows.
					// The value remainder is every row of dadosDb that did not end up in dados.
					var metasOutrosResultados = metas.Sum(x => x.Valor) - dados.Sum(x => x.Meta);
					var outrosResultados =
								dadosDb.Where(list => !dados.Contains(list)).ToList();

					// The "Outros" row, with code "0", is added only when either remainder is
					// positive.
					if (outrosResultados.Sum(x => x.Valor) > 0 || metasOutrosResultados > 0)
						dados.Add(new Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades.Dados
						{
							CodAgrupamento = "0",
							Agrupamento = "Outros",
							Valor = outrosResultados.Sum(x => x.Valor),
							Meta = metasOutrosResultados
						});
				}
			}


			// Six chart types share the column chart builder. The value, table and map types each
			// have their own builder. Any other presentation leaves tela empty.
			switch (apresentacao)
			{
				case Apresentacao.GraficoColunas:
				case Apresentacao.GraficoBarras:
				case Apresentacao.GraficoArea:
				case Apresentacao.GraficoLinha:
				case Apresentacao.GraficoPizza:
				case Apresentacao.GraficoDonut:
					var graficoColuna = new Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades.GraficoColuna();
					graficoColuna.Titulo = indicador.Titulo;
					graficoColuna.Legenda = indicador.Legenda;
					graficoColuna.Apresentacao = apresentacao;
					graficoColuna.Tamanho = indicador.Tamanho;
					graficoColuna.CorDaFonteTitulo = indicador.CorDaFonteTitulo;

					// The pie chart leaves out rows with a negative Valor. The other column-type
					// charts receive the full list.
					if (apresentacao == Apresentacao.GraficoPizza)
						graficoColuna.ListaDados = dados.Where(x => x.Valor >= 0).ToList();
					else
						graficoColuna.ListaDados = dados;

					graficoColuna.Width = "100%";
					graficoColuna.Height = "100%";
					graficoColuna.GroupWidth = 80;

					// Only these five data sources set the group description and the number
					// format. For any other source both properties are left unset.
					switch (fonteDados)
					{
						case FonteDados.NotasValor:
							var valorNota = EnumHelper.RetornaEnum<AgrupamentoIndicadorNotas>(indicador.Agrupamento);
							graficoColuna.DescricaoAgrupamento = EnumHelper.RetornaDescricaoDoEnumerado(valorNota, true);
							graficoColuna.Formatacao = "R$ #,##0.00";
							break;
						case FonteDados.NotasQuantidade:
							var quantidadeNota = EnumHelper.RetornaEnum<AgrupamentoIndicadorNotas>(indicador.Agrupamento);
							graficoColuna.DescricaoAgrupamento = EnumHelper.RetornaDescricaoDoEnumerado(quantidadeNota, true);
							graficoColuna.Formatacao = "#,###.##";
							break;
						case FonteDados.FinanceiroMovimentacaoRegimeCaixa:
							var financeiro = EnumHelper.RetornaEnum<AgrupamentoIndicadorFinanceiro>(indicador.Agrupamento);
							graficoColuna.DescricaoAgrupamento = EnumHelper.RetornaDescricaoDoEnumerado(financeiro, true);
							graficoColuna.Formatacao = "R$ #,##0.00";
							break;
						case FonteDados.PedidosValor:
							var valorPedido = EnumHelper.RetornaEnum<AgrupamentoIndicadorPedidos>(indicador.Agrupamento);
							graficoColuna.DescricaoAgrupamento = EnumHelper.RetornaDescricaoDoEnumerado(valorPedido, true);
							graficoColuna.Formatacao = "R$ #,##0.00";
							break;
						case FonteDados.PedidosQuantidade:
							var quantidadePedido = EnumHelper.RetornaEnum<AgrupamentoIndicadorPedidos>(indicador.Agrupamento);
							graficoColuna.DescricaoAgrupamento = EnumHelper.RetornaDescricaoDoEnumerado(quantidadePedido, true);
							graficoColuna.Formatacao = "#,###.##";
							break;
					}

					var skin = new Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Skin();
					// The font color follows the user's layout, with a light gray for the dark
					// layout and a darker gray otherwise.
					if (skin.RetornaTipoLayout() == Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Skin.TipoLayoutEnum.Dark)
						graficoColuna.CorDasFontes = "#ced4da";
					else
						graficoColuna.CorDasFontes = "#495057";

					tela += new Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.MontaGrafico().MontaGraficoColuna(graficoColuna, fonteDados);
					break;
				case Apresentacao.GraficoValor:
					var graficoValor = new Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades.GraficoValor();
					graficoValor.Titulo = indicador.Titulo;
					graficoValor.ListaDados = dados;
					graficoValor.Apresentacao = apresentacao;
					graficoValor.CasasDecimais = indicador.CasasDecimais;
					graficoValor.Prefixo = indicador.Prefixo;
					graficoValor.Sufixo = indicador.Sufixo;
					graficoValor.CorDaFonteLimiarInferior = indicador.CorDaFonteLimiarInferior;
					graficoValor.LimiarInferior = indicador.LimiarInferior;
					graficoValor.CorDaFonte = indicador.CorDaFonte;
					graficoValor.CorDaFonteTitulo = indicador.CorDaFonteTitulo;
					graficoValor.LimiarSuperior = indicador.LimiarSuperior;
					graficoValor.CorDaFonteLimiarSuperior = indicador.CorDaFonteLimiarSuperior;
					graficoValor.TamanhoDaFontePrefixo = indicador.TamanhoFontePrefixo.GetValueOrDefault();
					graficoValor.TamanhoDaFonte = indicador.TamanhoFonte.GetValueOrDefault();
					graficoValor.TamanhoDaFonteSufixo = indicador.TamanhoFonteSufixo.GetValueOrDefault();
					graficoValor.CorBackGroundLimiarInferior = indicador.CorBackgroundLimiarInferior;
					graficoValor.CorBackGroundLimiarSuperior = indicador.CorBackgroundLimiarSuperior;
					graficoValor.CorBackGround = indicador.CorBackground;
					graficoValor.TipoValor = indicador.TipoIndicadorValor;
					graficoValor.FormatoApresentacaoValor = indicador.FormatoApresentacaoValor;
					graficoValor.AliasLimiarIndicador = indicador.AliasLimiarIndicador;

					// Tamanho is read as "columns x rows", for example "3x1".
					var coluna = ConversorHelper.Byte(indicador.Tamanho.Split('x')[0]);
					var linha = ConversorHelper.Byte(indicador.Tamanho.Split('x')[1]);

					// A font size of zero means none was configured, so a size is derived from
					// Tamanho. For "3x1" the size is 20 + 30 = 50, capped to 38 because there is
					// one row. For "4x2" it stays 60. The cap at 255 keeps the value within a
					// byte.
					if (graficoValor.TamanhoDaFonte == 0)
					{
						var valor = 20 + (coluna > 1 ? coluna * 10 : 0);
						valor = linha < 2 && valor > 38 ? 38 : valor;
						valor = valor > 255 ? 255 : valor;
						graficoValor.TamanhoDaFonte = (byte)valor;
					}

					string padraoCorFundo = string.Empty;

					// The builder returns a background color through padraoCorFundo. That color is
					// written back to CorBackground on the indicator object passed in.
					tela += new Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.MontaGrafico().MontaGraficoValor(graficoValor, ref padraoCorFundo);
					indicador.CorBackground = padraoCorFundo;

					break;
				case Apresentacao.GraficoTabela:
					var graficoTabela = new Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades.GraficoTabela();
					var dadosRetorno = new System.Data.DataTable();
					// For sources other than a SQL query, Realizado becomes Valor as a percentage
					// of Meta, and 100 when there is no goal. For example, Valor 80 with Meta 200
					// gives 40.
					if (EnumHelper.RetornaEnum<Apresentacao>(indicador.Apresentacao) == Apresentacao.GraficoTabela && indicador.FonteDados != FonteDados.SQLConsulta)
					{
						dados.ForEach(x => x.Realizado = x.Meta > 0 ? ConversorHelper.Decimal(x.Valor * 100 / x.Meta) : 100);
						dadosRetorno = ConversorHelper.ListToDataTable(dados);
					}
					else
					{
						// When the helper returns true the query is rejected with this message and
						// nothing is run.
						if (ValidacoesHelper.ValidaOperacoesSQL(indicador.SQLConsulta, true))
							throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException("Não é permitido utilizar as palavras Alter, Delete, Drop, Insert, Update e Truncate na consulta SQL!");

						var comandoSql = new System.Text.StringBuilder();
						// Setting the session language before the indicator's query affects how
						// SQL Server formats dates and month names in the results.
						comandoSql.AppendLine(" Set Language 'Brazilian'; ");
						comandoSql.AppendLine(AjustaFiltrosSQLConsulta(indicador));

						try
						{
							dadosRetorno = _db.GerarTabela(comandoSql.ToString(), indicador.Titulo);
						}
						catch (Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException)
						{
							dadosRetorno = new System.Data.DataTable();
						}
					}
					// Column settings are passed to the table builder ordered by OrdemColuna. The
					// table height comes from the rows part of Tamanho.
					var exibicoesParametros = indicador.TAB_IndicadoresNewParametrosConsultaSQL.OrderBy(x => x.OrdemColuna).ToList();

					graficoTabela.Titulo = indicador.Titulo;
					graficoTabela.Dados = dadosRetorno;
					graficoTabela.Parametros = exibicoesParametros;
					graficoTabela.Apresentacao = apresentacao;
					graficoTabela.Height = ConversorHelper.Int(indicador.Tamanho.Split('x')[1]);
					graficoTabela.CorDaFonteTitulo = indicador.CorDaFonteTitulo;

					graficoTabela.AliasLimiarLinha = indicador.AliasLimiarLinha;
					graficoTabela.LimiarSuperiorNumeroLinha = indicador.LimiarSuperiorNumeroLinha;
					graficoTabela.LimiarInferiorNumeroLinha = indicador.LimiarInferiorNumeroLinha;
					graficoTabela.CorLimiarSuperiorLinha = indicador.CorLimiarSuperiorLinha;
					graficoTabela.CorLimiarInferiorLinha = indicador.CorLimiarInferiorLinha;
					graficoTabela.CorLimiarLinha = indicador.CorLimiarLinha;
					graficoTabela.TipoIndicadorValor = indicador.TipoIndicadorValor;
					graficoTabela.LimiarInferiorDataLinha = indicador.LimiarInferiorDataLinha;
					graficoTabela.LimiarSuperiorDataLinha = indicador.LimiarSuperiorDataLinha;

					tela += new Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.MontaGrafico().MontaGraficoTabela(graficoTabela, new Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Skin().RetornaTipoLayout());
					break;
				case Apresentacao.GraficoMapa:
					var graficoMapa = new Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades.GraficoMapa();
					var marcadores = new List<MV_MarcadoresMapa>();

					// Without a query the map has no markers and keeps its default center and
					// zoom.
					if (!string.IsNullOrWhiteSpace(indicador.SQLConsulta))
					{
						if (ValidacoesHelper.ValidaOperacoesSQL(indicador.SQLConsulta, true))
							throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException("Não é permitido utilizar as palavras Alter, Delete, Drop, Insert, Update e Truncate na consulta SQL!");

						try
						{
							// Any failure while running the query or converting its rows is
							// reported as an invalid format. The forbidden-word check sits outside
							// this try, so its own exception passes through unchanged.
							marcadores = ConversorHelper.DataTableToList<MV_MarcadoresMapa>(_db.GerarTabela(AjustaFiltrosSQLConsulta(indicador), indicador.Titulo));
						}
						catch (Exception)
						{
							throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException("Consulta no formato inválido! Não foi possível gerar os marcadores no mapa.");
						}
					}

					if (marcadores.Any())
					{
						// Rows with an empty latitude or longitude produce no marker, but they
						// still count for the initial view below.
						graficoMapa.Marcadores.AddRange(
							marcadores.Where(x => !string.IsNullOrWhiteSpace(x.Latitude) && !string.IsNullOrWhiteSpace(x.Longitude))
							.Select(x => new Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades.Marker
							{
								Lat = ConversorHelper.Decimal(x.Latitude),
								Lng = ConversorHelper.Decimal(x.Longitude),
								Icon = x.UrlImagemMarcador,
								Info = x.InfoHTML
							}));

						// The initial center and zoom are read from the first row returned,
						// whether or not that row produced a marker.
						graficoMapa.LatitudeInicial = ConversorHelper.Decimal(marcadores.First().LatitudeInicial);
						graficoMapa.LongitudeInicial = ConversorHelper.Decimal(marcadores.First().LongitudeInicial);
						graficoMapa.ZoomInicial = ConversorHelper.Int(marcadores.First().ZoomInicial);
					}

					// The element id is built from the indicator's Cod, so each indicator's map
					// gets its own id.
					graficoMapa.IdComponenteMapa = string.Format("map-{0}", indicador.Cod);

					tela += new Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.MontaGrafico().MontaGraficoMapa(graficoMapa);

					break;
			}

			return tela;
		}

	}
}
