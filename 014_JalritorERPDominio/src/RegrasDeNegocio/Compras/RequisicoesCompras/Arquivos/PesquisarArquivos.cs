/*
 * Reads requisition files, either one by key or the list still pending for a user.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Arquivos
{
	public class PesquisarArquivos
    {
        DataBaseEntities _db;
        public PesquisarArquivos(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }
		/// <summary>
		/// Throws instead of returning null, so AbrirBaixarArquivos and other callers can use the
		/// result directly.
		/// </summary>
		public TAB_RequisicoesComprasArquivos Pesquisar(int cod)
		{
			TAB_RequisicoesComprasArquivos tabRequisicoesComprasArquivos = _db.TAB_RequisicoesComprasArquivos.Find(cod);
			if (tabRequisicoesComprasArquivos == null)
				throw new RegraDeNegocioException("Arquivo da requisição de compra não encontrado!");

			return tabRequisicoesComprasArquivos;
		}
		/// <summary>
		/// A codUsuarios of 0 means the session user. Pending files are those owned by the user
		/// with no requisition set, which is the state GravarArquivos gives them.
		/// </summary>
		public List<TAB_RequisicoesComprasArquivos> RetornaArquivosPendentesUsuario(int codUsuarios = 0)
		{
			if (codUsuarios == 0)
				codUsuarios = _db.SessionUser.Cod;

			return _db.TAB_RequisicoesComprasArquivos.Where(rca => rca.CodUsuarios == codUsuarios && rca.CodRequisicoesCompras == null).ToList();
		}
    }
}
