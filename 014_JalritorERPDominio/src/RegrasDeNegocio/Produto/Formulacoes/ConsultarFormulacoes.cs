/*
 * Builds the filtered, projected and sorted query that lists formulations for a product or for a
 * user. The query is returned unexecuted; it runs against the context when enumerated, so that
 * context must still be usable then.
 */
using System.Linq;
using System.Web;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes
{
    public class ConsultarFormulacoes
    {
        private DataBaseEntities _db;

        public ConsultarFormulacoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_Formulacoes> CarregarDados(FiltrosFormulacoes filtrosFormulacoes, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // When CodProdutos is above zero the product filter applies. Otherwise, including when
            // it is null, rows are matched on CodUsuarios. Editar is set false on every projected
            // row.
            var query = _db.TAB_ProdutosFormulacoes
                .Where(f => filtrosFormulacoes.CodProdutos > 0 ? f.CodProdutos == filtrosFormulacoes.CodProdutos : f.CodUsuarios == filtrosFormulacoes.CodUsuarios)
                .Select(f => new MV_Formulacoes
                {
                    Cod = f.Cod,
                    CodProdutos = f.CodProdutos,
                    CodUsuarios = f.CodUsuarios,
                    Descricao = f.Descricao,
                    Observacao = f.Observacao,
                    Padrao = f.Padrao,
                    Editar = false
                });

            // Ordem must match one of the five column names exactly. For example, "Descricao" with
            // Ascending sorts by description from A to Z. Any other value, including the empty
            // default, sorts by Cod ascending whatever direcaoOrdem is.
            switch (ordem)
            {
                case "Cod":
                    // Any direction other than Ascending gives descending order.
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Cod) : query.OrderByDescending(x => x.Cod);
                    break;
                case "CodProdutos":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.CodProdutos) : query.OrderByDescending(x => x.CodProdutos);
                    break;
                case "Descricao":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Descricao) : query.OrderByDescending(x => x.Descricao);
                    break;
                case "Observacao":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Observacao) : query.OrderByDescending(x => x.Observacao);
                    break;
                case "Padrao":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Padrao) : query.OrderByDescending(x => x.Padrao);
                    break;
                default:
                    query = query.OrderBy(x => x.Cod);
                    break;
            }

            return query;
        }
    }
}
