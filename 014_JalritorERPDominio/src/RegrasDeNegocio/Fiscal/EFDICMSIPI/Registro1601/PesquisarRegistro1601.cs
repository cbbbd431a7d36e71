/*
 * Looks up a single Registro 1601 row by primary key using Find, which can return an instance the
 * context already tracks without a database round trip. When no row exists, it throws a
 * business-rule exception instead of returning null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq.Expressions;
using LinqKit;
using Evvavex.Util;
using System.Data.SqlClient;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601
{
    public class PesquisarRegistro1601
    {
        private DataBaseEntities db;

        /// <summary>
        /// Creates its own context when none is given.
        /// </summary>
        public PesquisarRegistro1601(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public TAB_EFDICMS_1601 Pesquisar(int cod)
        {
            var rEntity = db.TAB_EFDICMS_1601.Find(cod);

            if (rEntity == null)
                throw new RegraDeNegocioException("Registro 1601 não foi encontrado.");

            return rEntity;
        }
    }
}
