/*
 * Deletes TAB_NaturezaOperacaoGeradorRelatorios rows by key, one at a time or from a list. Before
 * each removal it runs the entity's Validar with TipoDeValidacao.Exclusao. The list overload calls
 * the single overload with persisteEntidade false, so each removal only marks a row and one
 * SaveChanges at the end commits them together. A caller passing false leaves saving to itself on
 * the shared context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Data.Entity;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios
{
	public class ExcluirNaturezaOperacaoGeradorRelatorios
	{
		DataBaseEntities _db;
		public ExcluirNaturezaOperacaoGeradorRelatorios(DataBaseEntities db = null)
		{
			if (db == null)
				this._db = new DataBaseEntities();
			else
				this._db = db;
		}

		public void Excluir(int codNaturezaOperacaoGeradorRelatorios, bool persisteEntidade = true)
		{

			TAB_NaturezaOperacaoGeradorRelatorios NaturezaOperacaoGeradorRelatorios = _db.TAB_NaturezaOperacaoGeradorRelatorios.Find(codNaturezaOperacaoGeradorRelatorios);

			// Find returns null for an unknown key, which aborts with RegraDeNegocioException
			// before anything is removed.
			if (NaturezaOperacaoGeradorRelatorios == null)
				throw new RegraDeNegocioException("Não foi possível remover, natureza de operação gerador relatório não encontrada");

			NaturezaOperacaoGeradorRelatorios.Validar(TipoDeValidacao.Exclusao, _db);

			_db.TAB_NaturezaOperacaoGeradorRelatorios.Remove(NaturezaOperacaoGeradorRelatorios);

			if (persisteEntidade)
				_db.SaveChanges();
		}
		public void Excluir(List<int> codNaturezaOperacaoGeradorRelatorios, bool persisteEntidade = true)
		{
			// If any code is unknown or fails validation, the exception is rewrapped and
			// SaveChanges is skipped, but rows removed earlier in the loop stay marked on the
			// context.
			try
			{
				foreach (int codigo in codNaturezaOperacaoGeradorRelatorios)
				{
					Excluir(codigo, false);
				}

				if (persisteEntidade)
					_db.SaveChanges();

			}
			catch (RegraDeNegocioException ex)
			{
				throw new RegraDeNegocioException(ex.Message, ex);
			}
		}
	}
}
