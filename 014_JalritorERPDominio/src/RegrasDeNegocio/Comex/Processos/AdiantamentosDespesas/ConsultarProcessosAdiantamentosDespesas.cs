/*
 * Builds a query that lists the financial titles linked to one comex process, with each title's
 * issue date, value and the name of its client. The second `from` with `DefaultIfEmpty` is a left
 * join, so a title with no matching client is still returned, with an empty `Fornecedor`. A null
 * `Valor` becomes 0. The query is deferred: it runs on the context held in `_db` only when the
 * caller enumerates it.
 */
using System.Linq;

using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.AdiantamentosDespesas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.Entidades;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.AdiantamentosDespesas
{
    public class ConsultarProcessosAdiantamentosDespesas
    {
        private DataBaseEntities _db;
        public ConsultarProcessosAdiantamentosDespesas(DataBaseEntities db = null)
        {
            // A context passed in is shared with the caller, along with its tracked entities. If
            // the argument is null, this instance creates its own context.
            _db = db ?? new DataBaseEntities();
        }
        public IQueryable<MV_ComexProcessosAdiantamentosDespesas> CarregarDados(int codComexProcessos)
        {
            var mvComexProcessosAdiantamentosDespesas = from tit in _db.TAB_FinanceiroTitulos
                                                        from cli in _db.TAB_Clientes.Where(x => x.Cod == tit.CodClientes).DefaultIfEmpty()
                                                        where tit.CodComexProcessos == codComexProcessos
                                                        select new MV_ComexProcessosAdiantamentosDespesas
                                                        {
                                                            Cod = tit.Cod,
                                                            Data = tit.DataEmissao,
                                                            Fornecedor = cli != null ? cli.Descricao : "",
                                                            Valor = tit.Valor ?? 0
                                                        };
            return mvComexProcessosAdiantamentosDespesas;
        }
    }
}
