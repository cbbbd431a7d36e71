/*
 * Accumulates available-stock queries into one combined query, so callers can build a result from
 * several sources step by step.
 */
using System.Data.Entity;
using System.Linq;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Combo._Classes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Inventario.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Enumeradores;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PVD;
using Jalritor.ERP.Dominio.RegrasDeNegocio.VendaNormal.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.VendaNormal.Enumeradores;
using Jalritor.Util.Entity;
using Jalritor.Util.Extension;
using Jalritor.Util.Extension.Ordernacao;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// The ref parameter lets a caller start from null and pass the same variable on every
        /// call; each call appends query to what it already holds.
        /// </summary>
        private void AdicionaQuery(ref IQueryable<Entidades.EstoqueDisponivel> queryDisp,
            IQueryable<Entidades.EstoqueDisponivel> query)
        {
            // Taking query as-is on the first call avoids calling Concat on a null source. Concat
            // keeps duplicate rows across the appended queries.
            if (queryDisp == null)
                queryDisp = query;
            else
                queryDisp = queryDisp.Concat(query);

        }
    }
}
