/*
 * Builds the list query of XML-sending routines, sorted by description and projected to key and
 * description only.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioXmlAcode.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioXmlAcode
{
    public class ConsultaRotinasAutomaticasEnvioXmlAcode
    {
        private DataBaseEntities _db;

        public ConsultaRotinasAutomaticasEnvioXmlAcode(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns an unexecuted query, so callers can add filters or paging that still run in SQL.
        /// The context must stay alive until the query is enumerated.
        /// </summary>
        public IQueryable<MV_ConsultaRotinasAutomaticasEnvioXmlAcode> CarregarDados()
        {
            var query = _db.TAB_RotinasAutomaticasEnvioXmlAcode.OrderBy(cons => cons.Descricao)
                .Select(cons => new MV_ConsultaRotinasAutomaticasEnvioXmlAcode()
                                {
                                    Cod = cons.Cod,
                                    Descricao = cons.Descricao
                                });

            return query;
        }
    }
}
