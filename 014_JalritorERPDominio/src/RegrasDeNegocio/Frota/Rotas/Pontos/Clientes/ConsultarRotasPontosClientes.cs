/*
 * Builds a deferred query that lists the clients attached to one route point. It joins the link
 * table to the client table to pick up each client's description, and sorts the rows by their
 * stored Ordem. The context either comes from the caller, sharing its unit of work, or is created
 * here.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.Repositorio.ModelFrota;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos.Clientes.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos.Clientes
{
    public class ConsultarRotasPontosClientes
    {
        private Repositorio.DataBaseEntities _db;
        public ConsultarRotasPontosClientes(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
            {
                _db = new Repositorio.DataBaseEntities();
            }
        }

        /// <summary>
        /// The result is an IQueryable, so nothing hits the database until it is enumerated, and
        /// any Where, paging or Count the caller adds becomes part of the same SQL.
        /// </summary>
        public IQueryable<MV_RotasPontosClientes> CarregarDados(int codRotasPontos)
        {
            var queryRPC = _db.frota_TAB_Rotas_PontosClientes;
            var queryC = _db.TAB_Clientes;

            // An inner join: a link row whose client code matches no client is left out of the
            // result.
            var consulta = queryRPC.Join(queryC,
                                           rpc => rpc.CodClientes,
                                           c => c.Cod,
                                           (rpc, c) => new { rpc, c })
                                   .Where(x => x.rpc.CodRotasPontos == codRotasPontos)
                                   .Select(x => new MV_RotasPontosClientes()
                                   {
                                       Cod = x.rpc.Cod,
                                       CodRotasPontos = x.rpc.CodRotasPontos,
                                       CodClientes = x.rpc.CodClientes,
                                       DescricaoClientes = x.c.Descricao,
                                       Ordem = x.rpc.Ordem
                                   }).OrderBy(x => x.Ordem);
            return consulta;
        }
    }
}
