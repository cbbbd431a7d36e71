/*
 * Builds a deferred query of the fiscal-category product groups linked to one PIS/COFINS rule.
 * Each link is joined to its category record and ordered by category code. The context is either
 * passed in by the caller or created here.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;
using System.Transactions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.ProdutosCategoriaFiscal
{
    public class ConsultarRegrasPisCofinsProdutosCategoriaFiscal
    {
        private DataBaseEntities _db;

        /// <summary>
        /// When no context is passed, this instance creates its own DataBaseEntities and keeps it.
        /// </summary>
        public ConsultarRegrasPisCofinsProdutosCategoriaFiscal(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Carrega dados da regra Pis Cofins e produtos da Categoria Fiscal
        /// </summary>
        /// <param name="codRegrasPisCofins"></param>
        /// <returns></returns>
        public IQueryable<Entidades.MV_ProdutosCategoriaFiscalRegrasPisCofins> CarregarDadosProdutosCategoriaFiscal(int codRegrasPisCofins)
        {
            // The query runs against _db only when it is enumerated. The inner join drops link
            // rows whose category code has no match.
            var query = from r in _db.TAB_RegrasPisCofinsProdutosCategoriaFiscal
                        join p in _db.TAB_ProdutosCategoriaFiscal on r.CodProdutosCategoriaFiscal equals p.Cod
                        where r.CodRegrasPisCofins == codRegrasPisCofins
                        orderby p.Cod
                        select new Entidades.MV_ProdutosCategoriaFiscalRegrasPisCofins
                        {
                            Cod = r.Cod,
                            CodProdutosCategoriaFiscal = p.Cod,
                            Descricao = p.Descricao,
                        };

            return query;
        }




    }
}
