/*
 * Generates the custom reports tied to a CodNaturezaOperacao for one note key. It does so only
 * when that TAB_NaturezaOperacao row has EmiteRelatoriosPersonalizados set. The requested file
 * codes are resolved to generator/file pairs, and each pair becomes an MV_RelatorioPersonalizado
 * handed to GeradorRelatorios. That class either renders it through the UpdatePanel or, after
 * asGerarBytes, returns it as byte arrays. ValidaParametrosTela sends the caller's list-view
 * parameters through FiltrosParametrosPersonalizados, behind the same flag check. The context and
 * panel given to the constructor are shared with each GeradorRelatorios created here.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios
{
	public class VerificarGeracaoRelatorioPersonalizadoNatureza
	{
		DataBaseEntities _db;
		UpdatePanel _upp;
		/// <summary>
		/// Set only by asGerarBytes; while false, GerarRelatorioPersonalizadoNatureza renders
		/// reports and returns an empty list.
		/// </summary>
		bool _gerarBytes = false;

		public VerificarGeracaoRelatorioPersonalizadoNatureza(DataBaseEntities db = null, UpdatePanel upp = null)
		{
			if (db != null)
				this._db = db;
			else
				this._db = new DataBaseEntities();

			this._upp = upp;
		}

		/// <summary>
		/// Fluent switch, as in new
		/// VerificarGeracaoRelatorioPersonalizadoNatureza(db).asGerarBytes().GerarRelatorioPersonalizadoNatureza(...).
		/// It stays on for every later call on the same instance.
		/// </summary>
		public VerificarGeracaoRelatorioPersonalizadoNatureza asGerarBytes()
		{
			_gerarBytes = true;
			return this;
		}

		public List<byte[]> GerarRelatorioPersonalizadoNatureza(int codNaturezaOperacao, List<int> codGeradorRelatoriosArquivos, int codNotas, MV_RelatorioPersonalizado relatorioPersonalizadoParametros = null)
		{
			List<byte[]> result = new List<byte[]>();

			try
			{
				// A missing row or a null EmiteRelatoriosPersonalizados gives false through
				// FirstOrDefault and GetValueOrDefault, so nothing is generated and the empty list
				// is returned.
				if (_db.TAB_NaturezaOperacao.Where(x => x.Cod == codNaturezaOperacao).Select(x => x.EmiteRelatoriosPersonalizados).FirstOrDefault().GetValueOrDefault())
				{
					MV_RelatorioPersonalizado relatorioPersonalizado;
					MV_NaturezaOperacaoGeradorRelatorios naturezaOperacaoGeradorRelatorio = new MV_NaturezaOperacaoGeradorRelatorios()
					{
						CodNaturezaOperacao = codNaturezaOperacao,
						NaturezaGeradorRelatorioArquivos = RetornaCodGeradorRelatoriosArquivos(codGeradorRelatoriosArquivos)
					};

					foreach (var registro in naturezaOperacaoGeradorRelatorio.NaturezaGeradorRelatorioArquivos)
					{
						// Each report gets the single codNotas as its whole key list.
						relatorioPersonalizado = new MV_RelatorioPersonalizado()
						{
							Chave = new List<int>() { codNotas },
							CodGeradorRelatorios = registro.CodGeradorRelatorio,
							CodArquivoGeradorRelatorios = registro.CodArquivoGeradorRelatorios,
							ModoImpressao = ModoImpressao.DefineProvider,
							Finalidade = Repositorio.ModelERP.GeradorRelatoriosFinalidade.TelaMenuExistente
						};

						// Only ListView, ProdutosCRM and CentrosCustoGridItens are copied from the
						// caller's parameters; the other fields keep the values set just above.
						if (relatorioPersonalizadoParametros != null)
						{
							relatorioPersonalizado.ListView = relatorioPersonalizadoParametros.ListView;
							relatorioPersonalizado.ProdutosCRM = relatorioPersonalizadoParametros.ProdutosCRM;
							relatorioPersonalizado.CentrosCustoGridItens = relatorioPersonalizadoParametros.CentrosCustoGridItens;
						}

						// Byte mode adds one array per resolved file; render mode adds nothing to
						// the result.
						if (_gerarBytes)
							result.Add(new GeradorRelatorios.GeradorRelatorios(_db, _upp).GerarBytes(relatorioPersonalizado));
						else
							new GeradorRelatorios.GeradorRelatorios(_db, _upp).Gerar(relatorioPersonalizado);
					}
				}
			}
			catch (RegraDeNegocioException ex)
			{
				throw new RegraDeNegocioException(ex.Message, ex);
			}

			return result;
		}

		public void ValidaParametrosTela(int codNaturezaOperacao, List<int> codGeradorRelatoriosArquivos, MV_RelatorioPersonalizado relatorioPersonalizado)
		{
			try
			{
				// The null-conditional Count makes a null or empty list skip validation, and &&
				// reads the database flag only when files were requested.
				if (codGeradorRelatoriosArquivos?.Count > 0 && _db.TAB_NaturezaOperacao.Where(x => x.Cod == codNaturezaOperacao).Select(x => x.EmiteRelatoriosPersonalizados).FirstOrDefault().GetValueOrDefault())
				{
					// Each item goes to RetornaCamposListView with a new
					// FiltrosParametrosPersonalizados. Its return value is not used, so only its
					// side effects and exceptions matter here.
					foreach (ListViewDataItem listViewItem in relatorioPersonalizado.ListView.Items)
					{
						FiltrosParametrosPersonalizados filtrosPersonalizados = new FiltrosParametrosPersonalizados(_db);
						filtrosPersonalizados.RetornaCamposListView(relatorioPersonalizado.ListView, listViewItem, relatorioPersonalizado.ProdutosCRM, relatorioPersonalizado.CentrosCustoGridItens, false, false);
					}
				}
			}
			catch (RegraDeNegocioException ex)
			{
				throw new RegraDeNegocioException(ex.Message, ex);
			}
		}

		/// <summary>
		/// Looks up the requested TAB_GeradorRelatoriosArquivos rows and pairs each file Cod with
		/// the CodGeradorRelatorios of its version. Codes not found are dropped, and a null
		/// generator code becomes 0. For example, codigos [10, 11] where only 10 exists, with
		/// version generator 4, yields the single pair (4, 10).
		/// </summary>
		List<MV_NaturezaGeradorRelatorioArquivos> RetornaCodGeradorRelatoriosArquivos(List<int> codigos)
		{
			List<MV_NaturezaGeradorRelatorioArquivos> result = new List<MV_NaturezaGeradorRelatorioArquivos>();

			var resultado = _db.TAB_GeradorRelatoriosArquivos.Where(x => codigos.Contains(x.Cod)).Select(x => new { x.Cod, x.TAB_GeradorRelatoriosVersoes.CodGeradorRelatorios }).ToList();

			foreach (var registro in resultado)
			{
				result.Add(new MV_NaturezaGeradorRelatorioArquivos()
				{
					CodGeradorRelatorio = registro.CodGeradorRelatorios.GetValueOrDefault(),
					CodArquivoGeradorRelatorios = registro.Cod
				});
			}

			return result;
		}
	}
}
