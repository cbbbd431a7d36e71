/*
 * Lists the NCM/CEST pairs attached to one ICMS rule as MV_NCMCESTRegrasICMS rows.
 */
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST
{
    public class ConsultarRegrasICMSNCMCEST
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A passed context lets this query share one unit of work with other classes; otherwise a
        /// new context is created.
        /// </summary>
        public ConsultarRegrasICMSNCMCEST(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns a deferred query ordered by link Cod; nothing runs until enumeration, and a rule
        /// with no links gives an empty result.
        /// </summary>
        public IQueryable<MV_NCMCESTRegrasICMS> CarregarDadosNCM(int codRegrasICMS)
        {
            var query =
                _db.TAB_RegrasICMSNCM.Where(reNCM => reNCM.CodRegrasICMS == codRegrasICMS)
                    .OrderBy(reNCM => reNCM.Cod)
                    .Select(reNCM => new MV_NCMCESTRegrasICMS
                    {
                        Cod = reNCM.Cod,
                        NCM = reNCM.NCM,
                        CEST = reNCM.CEST
                    });
            return query;
        }
    }
}
