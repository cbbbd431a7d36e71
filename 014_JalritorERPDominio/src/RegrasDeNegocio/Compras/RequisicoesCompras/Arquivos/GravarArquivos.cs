/*
 * Always inserts a new requisition file and never updates one; the view model's Cod is ignored.
 * The file is owned either by a requisition or by the session user, then validated as new and
 * added to the context. It is saved only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Arquivos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Arquivos
{
	public class GravarArquivos
    {
        DataBaseEntities _db;
        public GravarArquivos(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }
		public TAB_RequisicoesComprasArquivos Gravar(MV_Arquivos mvArquivos, bool persisteEntidade)
		{
			try
			{
				TAB_RequisicoesComprasArquivos tabRequisicoesComprasArquivos = new TAB_RequisicoesComprasArquivos();
				TipoDeValidacao tipoValidacao = TipoDeValidacao.Novo;

				// Exactly one owner is set. A positive requisition code links the file to that
				// requisition; otherwise the session user owns it and the requisition stays null,
				// which is the pending state read by RetornaArquivosPendentesUsuario.
				if (mvArquivos.CodRequisicoesCompras.Int() > 0)
				{
					tabRequisicoesComprasArquivos.CodRequisicoesCompras = mvArquivos.CodRequisicoesCompras;
					tabRequisicoesComprasArquivos.CodUsuarios = null;
				}
				else
				{
					tabRequisicoesComprasArquivos.CodUsuarios = _db.SessionUser.Cod;
					tabRequisicoesComprasArquivos.CodRequisicoesCompras = null;
				}

				tabRequisicoesComprasArquivos.Descricao = mvArquivos.Descricao;
				tabRequisicoesComprasArquivos.ArquivoBytes = mvArquivos.ArquivoBytes;

				// Validation runs before Add, so a rejected file is never placed in the context.
				tabRequisicoesComprasArquivos.Validar(tipoValidacao, _db);

				_db.TAB_RequisicoesComprasArquivos.Add(tabRequisicoesComprasArquivos);

				if (persisteEntidade)
					_db.SaveChanges();

				return tabRequisicoesComprasArquivos;
			}
			catch (RegraDeNegocioException ex)
			{
				// Business rule errors are rethrown with the same message, and other exceptions
				// pass through.
				throw new RegraDeNegocioException(ex.Message, ex);
			}
		}
    }
}
