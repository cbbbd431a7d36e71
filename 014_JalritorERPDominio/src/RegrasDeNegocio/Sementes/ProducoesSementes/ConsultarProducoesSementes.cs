/*
 * Holds a database context for seed-production queries, using the one passed in or creating a new
 * one; no query methods are defined here.
 */
using Jalritor.ERP.Dominio.Repositorio;
using LinqKit;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.SqlTypes;
using Evvavex.Util;
using Evvavex.ClienteInfo;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.ProducoesSementes
{
    public class ConsultarProducoesSementes
    {
        DataBaseEntities db;
        public ConsultarProducoesSementes(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

    }
}
