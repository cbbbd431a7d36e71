/*
 * Deletes an e-commerce title by key after it passes deletion validation. Saving is optional, so
 * the removal can join a larger unit of work.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosECommerce
{
    public class ExcluirTitulo
    {
		private DataBaseEntities _db;

		/// <summary>
		/// With no context given, the instance creates its own, which then owns all pending
		/// changes.
		/// </summary>
		public ExcluirTitulo(DataBaseEntities db = null)
		{
      if (db != null)
			  _db = db;
      else
        _db = new DataBaseEntities();
		}

		public void Excluir(int cod, Boolean persisteEntidade)
        {
            // Find looks up the row by primary key and may return an instance already tracked by
            // the context.
            var titulo = _db.TAB_FinanceiroTitulosECommerce.Find(cod);

            if (titulo == null)
                throw new RegraDeNegocioException("Título e-commerce não encontrado.");

            // A validation exception leaves the title in place, because Remove has not yet run.
            titulo.Validar(TipoDeValidacao.Exclusao, _db);

            _db.TAB_FinanceiroTitulosECommerce.Remove(titulo);

            //Persiste
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
