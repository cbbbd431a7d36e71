/*
 * Lists the TAB_ExpedicaoCanhotos rows of one shipment code, sorted by file name and reduced to
 * file name and code. It uses the context passed to the constructor, or creates its own when none
 * is given.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Canhotos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Data;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Canhotos
{
    public class ConsultarExpedicaoCanhotos
    {
        private readonly DataBaseEntities _db;

        public ConsultarExpedicaoCanhotos(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public IQueryable<MV_ExpedicaoCanhoto> Consultar(int codExpedicao)
        {
            // The query is deferred, so it runs only when the caller enumerates it, and the
            // context must still be alive then. An unknown shipment code gives an empty sequence.
            var query = _db.TAB_ExpedicaoCanhotos.Where(can => can.CodExpedicao == codExpedicao)
                                                 .OrderBy(can => can.NomeArquivo)
                                                 .Select(can => new MV_ExpedicaoCanhoto { NomeArquivo = can.NomeArquivo, Cod = can.Cod });
            return query.AsQueryable();
        }
    }
}
