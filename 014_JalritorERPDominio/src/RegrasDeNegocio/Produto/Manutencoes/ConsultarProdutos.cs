/*
 * Builds a query of active products joined to their optional brand, projected into MV_Produtos,
 * then narrowed by whichever MV_Filtros fields are set. The brand is a left join, and each product
 * also carries the client codes from its supplier links. Filters are combined with LinqKit into
 * one predicate over the projected fields, so they apply to the projected values rather than the
 * raw table columns. The query is returned unexecuted and stays bound to the context held by the
 * instance.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Manutencoes.Entidades;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Manutencoes
{
    public class ConsultarProdutos
    {
        DataBaseEntities _db;
        /// <summary>
        /// Uses the caller's context when one is given, so its queries share that context;
        /// otherwise it creates its own.
        /// </summary>
        public ConsultarProdutos(DataBaseEntities db = null)
        {
            if (db != null)
            {
                _db = db;
            }
            else
            {
                _db = new DataBaseEntities();
            }
        }

        public IQueryable<MV_Produtos> CarregarDados (MV_Filtros filtros)
        {
            // DefaultIfEmpty makes the brand join a left join, so a product without a brand still
            // appears with prm null and Marca set to an empty string.
            var query = from prod in _db.TAB_Produtos
                        from prm in _db.TAB_ProdutosMarcas.Where(x => x.Cod == prod.CodProdutosMarcas).DefaultIfEmpty()
                        where prod.Ativo == true
                        orderby prod.Cod descending
                        select new MV_Produtos
                        {
                            Cod = prod.Cod,
                            Descricao = prod.Descricao,
                            PesoBruto = prod.PesoBruto ?? 0,
                            PesoLiquido = prod.PesoLiquido ?? 0,
                            UnidadeCompra = prod.UnidadeCompra,
                            UnidadeVenda = prod.UnidadeVenda,
                            NCM = prod.NCM,
                            AliquotaImpostoImportacao = prod.AliquotaImpostoImportacao,
                            Referencia = prod.Referencia,
                            PermiteVendaFracionada = (prod.PermiteVendaFracionada ?? 0b0) > 0,
                            CodProdutosMarcas = prod.CodProdutosMarcas ?? 0,
                            CodProdutosCategoriasFiscal = prod.CodProdutosCategoriaFiscal,
                            CodProdutosCategorias = prod.CodCategorias ?? 0,
                            CodProdutosGrupos = prod.CodProdutosGrupos ?? 0,
                            GrupoSimilaridade = prod.GrupoSimilaridade,
                            DescricaoReduzida = prod.DescricaoReduzida,
                            Texto = prod.Texto,
                            Observacoes = prod.Observacoes,
                            Marca = prm != null ? prm.Descricao : string.Empty,
                            PrincipioAtivo = prod.PrincipioAtivo,
                            Ativo = prod.Ativo ?? false,
                            CertificadoInmetro = prod.CertificadoInmetro,
                            ValidadeCertificadoInmetro = prod.ValidadeCertificadoInmetro,
                            CodClientes = _db.TAB_ProdutosFornecedores.Where(cliente => cliente.CodProdutos == prod.Cod).Select(cliente => cliente.CodClientes).ToList(),
                        };

            // Starting from True means that with no filter set, every active product is returned,
            // newest code first.
            var predicate = PredicateBuilder.True<MV_Produtos>();

            if (string.IsNullOrWhiteSpace(filtros.NCM) == false)
                predicate = predicate.And(x => x.NCM == filtros.NCM);
            if (string.IsNullOrWhiteSpace(filtros.Referencia) == false)
                predicate = predicate.And(x => x.Referencia == filtros.Referencia);
            // Zero or negative means no brand filter.
            if (filtros.CodProdutosMarcas > 0)
                predicate = predicate.And(x => x.CodProdutosMarcas == filtros.CodProdutosMarcas);

            // Keeps products that have a supplier link whose CodClientes equals the given code.
            if (filtros.CodClientes > 0)
            {
                predicate = predicate
                    .And(x => x.CodClientes.Contains(filtros.CodClientes));
            }

            // The list must not be null. Products with a null group were projected as 0, so a list
            // containing 0 also matches ungrouped products.
            if (filtros.CodProdutosGrupos.Count > 0)
                predicate = predicate.And(x => filtros.CodProdutosGrupos.Contains(x.CodProdutosGrupos));

            if (string.IsNullOrWhiteSpace(filtros.Pesquisa) == false)
            {
                // The code must match exactly, while the text fields match by substring. For
                // example, "123" matches product 123, or any product whose description contains
                // "123".
                predicate = predicate
                    .And(x => x.Cod.ToString() == filtros.Pesquisa ||
                         x.Descricao.Contains(filtros.Pesquisa) ||
                         x.DescricaoReduzida.Contains(filtros.Pesquisa) ||
                         x.Marca.Contains(filtros.Pesquisa) ||
                         x.Referencia.Contains(filtros.Pesquisa) ||
                         x.Texto.Contains(filtros.Pesquisa) ||
                         x.Observacoes.Contains(filtros.Pesquisa) ||
                         x.NCM.Contains(filtros.Pesquisa) ||
                         x.GrupoSimilaridade.Contains(filtros.Pesquisa) ||
                         x.PrincipioAtivo.Contains(filtros.Pesquisa) ||
                         x.CertificadoInmetro.Contains(filtros.Pesquisa));
            }

            // AsExpandable lets Entity Framework translate the predicate that LinqKit combined.
            query = query.AsExpandable().Where(predicate);

            return query;
        }
    }
}
