/*
 * Lists Auryn price-table mappings by inner-joining TAB_AurynTabelasPrecos with
 * TAB_ProdutosPrecosTipos on the price type code. Each pair becomes a display row with the mapping
 * code, the Auryn table name and the price type description. The sorted query is returned without
 * being executed.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.TabelasPrecos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.TabelasPrecos
{
    public class ConsultarTabelasPrecos
    {
        private DataBaseEntities _db;

        public ConsultarTabelasPrecos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_AurynTabelasPrecos> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // As an inner join, a mapping whose CodProdutosPrecosTipos matches no price type is
            // left out of the list.
            var dados = this._db.TAB_AurynTabelasPrecos.Join(this._db.TAB_ProdutosPrecosTipos,
                aurynPre => aurynPre.CodProdutosPrecosTipos,
                pre => pre.Cod,
                (aurynPre, pre) => new MV_AurynTabelasPrecos()
                {
                    Cod = aurynPre.Cod,
                    TabelaPrecoAuryn = aurynPre.TabelaPrecoAuryn,
                    TabelaPreco = pre.Descricao

                });
            // Either named column sorts in the requested direction. Any other value, including the
            // empty default, ignores direcaoOrdem and sorts ascending by TabelaPreco, then
            // TabelaPrecoAuryn: rows (B,x),(A,z),(A,y) come out as (A,y),(A,z),(B,x).
            switch (ordem)
            {
                case "TabelaPreco":
                    dados = direcaoOrdem == SortDirection.Ascending ? dados.OrderBy(x => x.TabelaPreco) : dados.OrderByDescending(x => x.TabelaPreco);
                    break;
                case "TabelaPrecoAuryn":
                    dados = direcaoOrdem == SortDirection.Ascending ? dados.OrderBy(x => x.TabelaPrecoAuryn) : dados.OrderByDescending(x => x.TabelaPrecoAuryn);
                    break;
                default:
                    dados = dados.OrderBy(x => x.TabelaPreco).ThenBy(x => x.TabelaPrecoAuryn);
                    break;
            }
            return dados;

        }

    }


}
