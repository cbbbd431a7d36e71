using System.Data.Entity;
using System.Linq;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// Builds the availability query one partial query at a time: the first call only assigns
        /// it, each later call appends. Pass null on the first call so nothing is concatenated onto
        /// an empty source.
        /// </summary>
        private void AdicionaQuery(ref IQueryable<Entidades.EstoqueDisponivel> queryDisp,
            IQueryable<Entidades.EstoqueDisponivel> query)
        {
            // Concat keeps duplicate rows, unlike Union, so a product returned by two partial
            // queries counts twice.
            if (queryDisp == null)
                queryDisp = query;
            else
                queryDisp = queryDisp.Concat(query);

        }
    }
}
