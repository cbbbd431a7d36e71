using Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using LinqKit;
using System.Linq.Expressions;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao
{
    public class ConsultarExpedicao
    {

        DataBaseEntities db = null;
        /// <summary>
        /// The field shares its name with the parameter, so this.db is needed to assign the field
        /// and not the parameter.
        /// </summary>
        public ConsultarExpedicao(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }


    }
}
