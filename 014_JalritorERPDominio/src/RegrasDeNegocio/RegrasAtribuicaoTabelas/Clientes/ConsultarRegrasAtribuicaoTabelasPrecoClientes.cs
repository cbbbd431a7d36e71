/*
 * Builds a deferred query that lists the clients linked to one price-table assignment rule. It
 * joins each link row to its client record so that callers get the link key, the client key and a
 * display label.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Clientes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Clientes
{
    public class ConsultarRegrasAtribuicaoTabelasPrecoClientes
    {
        DataBaseEntities _db;

        public ConsultarRegrasAtribuicaoTabelasPrecoClientes(DataBaseEntities db = null)        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_RegrasAtribuicaoTabelasPrecoClientes> CarregarDadosClientes(int codRegras)
        {
            // This is an inner join, so a link whose client key has no matching client is dropped.
            // The query is filtered and sorted by link key, but it runs only when the caller
            // enumerates it. For example, client 15 with description "Acme" gives the label "15 -
            // Acme".
            var query = _db.TAB_RegrasAtribuicaoTabelasPrecoClientes.Join(_db.TAB_Clientes, reCli => reCli.CodClientes, cli => cli.Cod, (reCli, cli) => new { reCli, cli })
                .Where(h => h.reCli.CodRegrasAtribuicaoTabelasPreco == codRegras)
                .OrderBy(h => h.reCli.Cod)
                .Select(h => new MV_RegrasAtribuicaoTabelasPrecoClientes
                {
                    Cod = h.reCli.Cod,
                    CodClientes = h.cli.Cod,
                    Descricao = h.cli.Cod + " - " + h.cli.Descricao
                });

            return query;

        }


    }
}
