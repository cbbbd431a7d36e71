/*
 * Loads a requisition file by key through PesquisarArquivos, which throws if the file is missing.
 * It then hands the file's bytes and name to ArquivosHelper to open or download.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Arquivos
{
	public class AbrirBaixarArquivos
	{
		DataBaseEntities _db;
		public AbrirBaixarArquivos(DataBaseEntities db = null)
		{
			if (db != null)
				this._db = db;
			else
				this._db = new DataBaseEntities();
		}
		public void AbreBaixaArquivo(int codArquivos)
		{
			var arquivos = new PesquisarArquivos(_db).Pesquisar(codArquivos);
			ArquivosHelper.AbreBaixaArquivo(arquivos.ArquivoBytes, arquivos.Descricao, false);
		}
	}
}
