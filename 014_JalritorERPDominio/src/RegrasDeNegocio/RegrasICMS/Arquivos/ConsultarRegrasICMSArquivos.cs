/*
 * Reads the stored file name of one ICMS rule into MV_ArquivosRegrasICMS rows, using the context
 * passed to the constructor or a new one.
 */
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Arquivos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Arquivos
{
    public  class ConsultarRegrasICMSArquivos
    {
        private DataBaseEntities _db;

        public ConsultarRegrasICMSArquivos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Filters TAB_RegrasICMS itself by Cod, so each row carries the rule's own NomeArquivo;
        /// the query is deferred until enumerated.
        /// </summary>
        public IQueryable<MV_ArquivosRegrasICMS> CarregarDados(int codRegrasICMS)
        {
            var query =
                _db.TAB_RegrasICMS.Where(r => r.Cod == codRegrasICMS)
                    .OrderBy(r => r.Cod)
                    .Select(r => new MV_ArquivosRegrasICMS { CodRegrasICMS = r.Cod, NomeArquivo = r.NomeArquivo });
            return query;
        }
    }
}
