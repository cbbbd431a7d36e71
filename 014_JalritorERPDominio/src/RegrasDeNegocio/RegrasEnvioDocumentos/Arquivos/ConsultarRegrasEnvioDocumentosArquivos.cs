/*
 * Returns a deferred query of the files attached to one TAB_RegrasEnvioDocumentos code, ordered by
 * DescricaoArquivo and projected to MV_ArquivosRegrasEnvioDocumentos.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Arquivos.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Arquivos
{
	public class ConsultarRegrasEnvioDocumentosArquivos
	{
		DataBaseEntities _db;
		public ConsultarRegrasEnvioDocumentosArquivos(DataBaseEntities db = null)
		{
			if (db != null)
				this._db = db;
			else
				this._db = new DataBaseEntities();
		}

		public IQueryable<MV_ArquivosRegrasEnvioDocumentos> CarregarDadosArquivos(int codRegrasEnvioDocumentos)
		{
			// Imagem is always an empty string and CodRegrasEnvioDocumentos stays 0 in each
			// projected item. ArquivoBytes is loaded with every row when the query is enumerated.
			var result = _db.TAB_RegrasEnvioDocumentosArquivos.Where(rarq => rarq.CodRegrasEnvioDocumentos == codRegrasEnvioDocumentos).OrderBy(rarq => rarq.DescricaoArquivo).Select(rarq => new MV_ArquivosRegrasEnvioDocumentos()
			{
				Cod = rarq.Cod,
				DescricaoArquivo = rarq.DescricaoArquivo,
				Imagem = "",
				ArquivoBytes = rarq.ArquivoBytes
			});

			return result;
		}
	}
}
