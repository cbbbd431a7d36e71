/*
 * Maps a dashboard filter component to the column it narrows in an indicator query, by data
 * source. A caller sets Componente and calls asFonteDados with the indicator's data source, which
 * picks one of three static tables; Alias then looks Componente up in the table picked.
 * asFonteDados returns the same instance, so the two steps chain, and the chosen table stays in
 * place until the next call. The instance therefore holds state and answers for one source at a
 * time.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    /// <summary>
    /// The column of an indicator's query that a dashboard filter component narrows, by data source.
    /// The aliases are those of the query FonteDadosIndicadores builds (nt invoices, it their items,
    /// ped order items, bc cash movements, cli, cid, prod). A component with no column for the source
    /// has an empty alias and is left out.
    /// </summary>
    public class FiltrosAliasFonteDados
    {
        /// <summary>
        /// Invoice source. ListaVendedores and ListaFuncionarios both narrow nt.CodVendedor.
        /// Entries on cli, cid, prod or ntCC only resolve when the query has those joins, which
        /// FonteDadosIndicadores.MontaLeftOuterJoin adds from the invoice link flags or the
        /// grouping.
        /// </summary>
        private static readonly Dictionary<ComponenteFiltrosParametros, string> _notas = new Dictionary<ComponenteFiltrosParametros, string>
        {
            { ComponenteFiltrosParametros.ListaEmpresas, "nt.CodEmpresas" },
            { ComponenteFiltrosParametros.ListaClientes, "nt.CodClientes" },
            { ComponenteFiltrosParametros.ListaNaturezasOperacao, "nt.CodNaturezaOperacao" },
            { ComponenteFiltrosParametros.ListaVendedores, "nt.CodVendedor" },
            { ComponenteFiltrosParametros.ListaFuncionarios, "nt.CodVendedor" },
            { ComponenteFiltrosParametros.ListaCidades, "cli.CodCidades" },
            { ComponenteFiltrosParametros.ListaRotas, "cli.CodRotas" },
            { ComponenteFiltrosParametros.ListaEstados, "cid.Estado" },
            { ComponenteFiltrosParametros.ListaProdutos, "it.CodProdutos" },
            { ComponenteFiltrosParametros.ListaProdutosGrupos, "prod.CodProdutosGrupos" },
            { ComponenteFiltrosParametros.ListaProdutosCategorias, "prod.CodCategorias" },
            { ComponenteFiltrosParametros.ListaProdutosMarcas, "prod.CodProdutosMarcas" },
            { ComponenteFiltrosParametros.ListaGrupoSimilaridade, "prod.GrupoSimilaridade" },
            { ComponenteFiltrosParametros.ListaCentrosCusto, "ntCC.CodCentrosCusto" }
        };

        /// <summary>
        /// Order source: the rows are order items, so product and cost centre are columns of ped
        /// itself rather than of a join. ListaPedidosStatus has a column only in this table.
        /// </summary>
        private static readonly Dictionary<ComponenteFiltrosParametros, string> _pedidos = new Dictionary<ComponenteFiltrosParametros, string>
        {
            { ComponenteFiltrosParametros.ListaEmpresas, "ped.CodEmpresas" },
            { ComponenteFiltrosParametros.ListaClientes, "ped.CodClientes" },
            { ComponenteFiltrosParametros.ListaNaturezasOperacao, "ped.CodNaturezaOperacao" },
            { ComponenteFiltrosParametros.ListaVendedores, "ped.CodVendedores" },
            { ComponenteFiltrosParametros.ListaFuncionarios, "ped.CodVendedores" },
            { ComponenteFiltrosParametros.ListaPedidosStatus, "ped.Status" },
            { ComponenteFiltrosParametros.ListaCidades, "cli.CodCidades" },
            { ComponenteFiltrosParametros.ListaRotas, "cli.CodRotas" },
            { ComponenteFiltrosParametros.ListaEstados, "cid.Estado" },
            { ComponenteFiltrosParametros.ListaProdutos, "ped.CodProdutos" },
            { ComponenteFiltrosParametros.ListaProdutosGrupos, "prod.CodProdutosGrupos" },
            { ComponenteFiltrosParametros.ListaProdutosCategorias, "prod.CodCategorias" },
            { ComponenteFiltrosParametros.ListaProdutosMarcas, "prod.CodProdutosMarcas" },
            { ComponenteFiltrosParametros.ListaGrupoSimilaridade, "prod.GrupoSimilaridade" },
            { ComponenteFiltrosParametros.ListaCentrosCusto, "ped.CodCentrosCusto" }
        };

        /// <summary>
        /// Cash movements narrow only by company, chart of accounts and cost centre, all columns of
        /// bc; any other component gets an empty alias under this source.
        /// </summary>
        private static readonly Dictionary<ComponenteFiltrosParametros, string> _financeiro = new Dictionary<ComponenteFiltrosParametros, string>
        {
            { ComponenteFiltrosParametros.ListaEmpresas, "bc.CodEmpresas" },
            { ComponenteFiltrosParametros.ListaPlanosContas, "bc.CodPlanoContas" },
            { ComponenteFiltrosParametros.ListaCentrosCusto, "bc.CodCentrosCusto" }
        };

        /// <summary>
        /// Starts empty, so Alias is an empty string for every component until asFonteDados has
        /// run.
        /// </summary>
        private Dictionary<ComponenteFiltrosParametros, string> _aliases = new Dictionary<ComponenteFiltrosParametros, string>();

        public ComponenteFiltrosParametros Componente { get; set; }

        public string Alias
        {
            get
            {
                string alias;
                // TryGetValue keeps a missing key from throwing: a component absent from the
                // chosen table, such as ListaRotas under the cash source, yields an empty string.
                return _aliases.TryGetValue(Componente, out alias) ? alias : string.Empty;
            }
        }

        public FiltrosAliasFonteDados asFonteDados(FonteDados fonteDados)
        {
            switch (fonteDados)
            {
                case FonteDados.NotasValor:
                case FonteDados.NotasQuantidade:
                    // The field now refers to the shared static table itself; both invoice
                    // sources, value and quantity, read the same columns.
                    _aliases = _notas;
                    break;
                case FonteDados.PedidosValor:
                case FonteDados.PedidosQuantidade:
                    _aliases = _pedidos;
                    break;
                case FonteDados.FinanceiroMovimentacaoRegimeCaixa:
                    _aliases = _financeiro;
                    break;
                default:
                    // Any other source gets a fresh empty table, so every component has an empty
                    // alias under it.
                    _aliases = new Dictionary<ComponenteFiltrosParametros, string>();
                    break;
            }

            // Returning this lets the call chain straight into Alias, e.g. new
            // FiltrosAliasFonteDados { Componente = c }.asFonteDados(f).Alias.
            return this;
        }
    }
}
