/*
 * Replaces the whole set of report-generator links for one CodNaturezaOperacao. It loads the
 * existing links through ConsultaNaturezaOperacaoGeradorRelatorios and marks them for deletion
 * through ExcluirNaturezaOperacaoGeradorRelatorios. It then adds one new row per code in
 * CodGeradorRelatorios. All three classes share this instance's context, so deletions and
 * insertions commit in the same SaveChanges.
 */
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios
{
	public class GravarNaturezaOperacaoGeradorRelatorios
	{
		DataBaseEntities db;
		public GravarNaturezaOperacaoGeradorRelatorios(DataBaseEntities db = null)
		{
			if (db == null)
				this.db = new DataBaseEntities();
			else
				this.db = db;
		}

		public TAB_NaturezaOperacaoGeradorRelatorios Gravar(MV_NaturezaOperacaoGeradorRelatorios mvNaturezaOperacaoGeradorRelatorios, bool persisteEntidade)
		{
			try
			{
				TAB_NaturezaOperacaoGeradorRelatorios NaturezaOperacaoGeradorRelatorios = null;
				TipoDeValidacao TipoValidacao = TipoDeValidacao.Insercao;
				// With CodNaturezaOperacao 0 or less the query has no filter, so every link in the
				// table is loaded and deleted. For example, links 5 and 6 exist for code 3 and the
				// input is [7]: 5 and 6 are removed and one row with CodGeradorRelatorio 7 is
				// added.
				var consulta = new ConsultaNaturezaOperacaoGeradorRelatorios(db).CarregarDados(mvNaturezaOperacaoGeradorRelatorios.CodNaturezaOperacao).ToList();

				//	Apaga os codigos resultantes da consulta caso existam
				if (consulta.Count != 0)
					new ExcluirNaturezaOperacaoGeradorRelatorios(db).Excluir(consulta.Select(x => x.Cod).ToList(), false);

				// Each new link is validated before it is added; with persisteEntidade true, all
				// changes are saved together once every link has been added.
				foreach (var codigo in mvNaturezaOperacaoGeradorRelatorios.CodGeradorRelatorios)
				{
					NaturezaOperacaoGeradorRelatorios = new TAB_NaturezaOperacaoGeradorRelatorios();
					NaturezaOperacaoGeradorRelatorios.CodNaturezaOperacao = mvNaturezaOperacaoGeradorRelatorios.CodNaturezaOperacao;
					NaturezaOperacaoGeradorRelatorios.CodGeradorRelatorio = codigo;
					NaturezaOperacaoGeradorRelatorios.Validar(TipoValidacao, db);

					db.TAB_NaturezaOperacaoGeradorRelatorios.Add(NaturezaOperacaoGeradorRelatorios);
				}

				if (persisteEntidade)
					db.SaveChanges();

				return null;
			}
			catch (RegraDeNegocioException ex)
			{
				throw new RegraDeNegocioException(ex.Message, ex);
			}
		}
	}
}
