/*
 * Inserts one TAB_RegrasEnvioDocumentosArquivos built from an MV_ArquivosRegrasEnvioDocumentos and
 * returns the new entity. It validates the entity with TipoDeValidacao.Insercao before adding it
 * to the context. With persisteEntidade false the row is only added, and the caller must call
 * SaveChanges on the shared context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Arquivos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Arquivos
{
	public class GravarRegrasEnvioDocumentosArquivos
	{
		DataBaseEntities _db;

		public GravarRegrasEnvioDocumentosArquivos(DataBaseEntities db = null)
		{
			if (db == null)
				this._db = new DataBaseEntities();
			else
				this._db = db;
		}

		public TAB_RegrasEnvioDocumentosArquivos Gravar(MV_ArquivosRegrasEnvioDocumentos mvRegrasEnvioDocumentosArquivos, bool persisteEntidade)
		{
			try
			{
				TAB_RegrasEnvioDocumentosArquivos RegrasEnvioDocumentosArquivos = new TAB_RegrasEnvioDocumentosArquivos();
				TipoDeValidacao TipoValidacao = TipoDeValidacao.Insercao;

				// Linking through the navigation property lets a file attach to a parent rule that
				// may still be unsaved in the same context. Otherwise the plain code is used.
				if (mvRegrasEnvioDocumentosArquivos.TAB_RegrasEnvioDocumentos != null)
					RegrasEnvioDocumentosArquivos.TAB_RegrasEnvioDocumentos = mvRegrasEnvioDocumentosArquivos.TAB_RegrasEnvioDocumentos;
				else
					RegrasEnvioDocumentosArquivos.CodRegrasEnvioDocumentos = mvRegrasEnvioDocumentosArquivos.CodRegrasEnvioDocumentos;

				RegrasEnvioDocumentosArquivos.DescricaoArquivo = mvRegrasEnvioDocumentosArquivos.DescricaoArquivo;
				RegrasEnvioDocumentosArquivos.ArquivoBytes = mvRegrasEnvioDocumentosArquivos.ArquivoBytes;

				RegrasEnvioDocumentosArquivos.Validar(TipoValidacao, this._db);

				_db.TAB_RegrasEnvioDocumentosArquivos.Add(RegrasEnvioDocumentosArquivos);

				if (persisteEntidade)
					_db.SaveChanges();

				return RegrasEnvioDocumentosArquivos;
			}
			catch (RegraDeNegocioException ex)
			{
				throw new RegraDeNegocioException(ex.Message, ex);
			}
		}
	}
}
