// The product queries of ConsultaProdutos: the products with their link to the store, whole
// (without grade) or one row per grade variant (with grade, the variants linked to the store or
// those not linked yet), with or without their available stock in the store's companies; and the
// origin's own filter.
using System;
using System.Linq;
using System.Linq.Expressions;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos
{
    public partial class ConsultaProdutos
    {
        /// <summary>
        /// Whole-product rows with the store's stock. porLoteGrade false sums every lot.
        /// </summary>
        private IQueryable<MV_Produtos> RetornaQuerySemGradeComDisponivel()
        {
            return ComDisponivel(RetornaQuerySemGradeSemDisponivel(), false);
        }

        /// <summary>
        /// One row per product, with its link to the store when there is one.
        /// </summary>
        private IQueryable<MV_Produtos> RetornaQuerySemGradeSemDisponivel()
        {
            // Copied to a local so the expression tree captures a plain value instead of reading
            // the field through this.
            int codEcommerce = _codEcommerce;

            // The left join keeps a product that has no link to this store, and its pe fields then
            // come out null or 0. A product with more than one link row for the store appears once
            // per link. Integrado needs a non-empty integration code, not just a link row.
            var query = from p in _db.TAB_Produtos
                        from pe in _db.TAB_ProdutosECommerce.Where(x => x.CodProdutos == p.Cod && x.CodECommerce == codEcommerce).DefaultIfEmpty()
                        select new MV_Produtos
                        {
                            // CodProdutosGradeTipo 0 marks a whole-product row. ComDisponivel
                            // reads 0 as "sum all lots".
                            Cod = p.Cod,
                            CodProdutosGradeTipo = 0,
                            Produto = p.Descricao,
                            DescricaoEcommerce = pe.Descricao,
                            Referencia = p.Referencia,
                            Texto = p.Texto,
                            DescricaoReduzida = p.DescricaoReduzida,
                            Observacoes = p.Observacoes,
                            GrupoSimilaridade = p.GrupoSimilaridade,
                            CodCategorias = p.CodCategorias ?? 0,
                            CodProdutosGrupos = p.CodProdutosGrupos ?? 0,
                            CodProdutosMarcas = p.CodProdutosMarcas ?? 0,
                            Ativo = p.Ativo ?? false,
                            ControlarGrade = p.ControlarGrade ?? 0,
                            CodProdutosGrade = p.CodProdutosGrade ?? 0,
                            CodProdutosECommerce = pe == null ? 0 : pe.Cod,
                            CodigoProdutoIntegracao = pe.CodigoProdutoIntegracao,
                            CodigoVarianteIntegracao = pe.CodigoVarianteIntegracao,
                            Grade = "",
                            Integrado = pe != null && pe.CodigoProdutoIntegracao != null && pe.CodigoProdutoIntegracao != "",
                            ErroIntegracao = pe.ErroIntegracao,
                            DataIntegracao = pe.DataIntegracao,
                            DataUltimaAlteracao = p.DataUltimaAlteracao,
                            Disponivel = 0
                        };

            // The shared filters are applied here. Whole-product rows reused by the grade query
            // therefore arrive already filtered.
            return AdicionaFiltrosProdutosQuerySemGrade(query);
        }

        /// <summary>
        /// Grade rows with stock, where porLoteGrade is true. Whole-product rows in this union
        /// still sum all lots, because their grade type is 0.
        /// </summary>
        private IQueryable<MV_Produtos> RetornaQueryComGradeComDisponivel(Tipo tipo)
        {
            // ComDisponivel wraps the union, so both the variant rows and the whole-product rows
            // get their stock from the same query.
            return ComDisponivel(RetornaQueryComGradeSemDisponivel(tipo), true);
        }

        /// <summary>
        /// One row per grade variant of the products that control grade (linked to the store for
        /// Integrados, not linked for NaoIntegrados, both for Todos), and one row per product for
        /// those that do not.
        /// </summary>
        private IQueryable<MV_Produtos> RetornaQueryComGradeSemDisponivel(Tipo tipo)
        {
            // Copied to a local for the expression tree, as in the whole-product query.
            int codEcommerce = _codEcommerce;
            bool integrados = tipo != Tipo.NaoIntegrados;
            // Together with the flag above, this selects which side of the variant join the where
            // clause keeps.
            bool naoIntegrados = tipo != Tipo.Integrados;

            // The grade types are an inner join, so a grade-controlled product whose grade has no
            // types yields no row. v is null when the product has no link or the link has no
            // variant for that grade type. Example: grade types 3 and 4, with a variant only for
            // 3. For Integrados the result is row 3, and for NaoIntegrados it is row 4.
            var grades = from p in _db.TAB_Produtos
                         from gt in _db.TAB_ProdutosGradeTipo.Where(x => x.CodProdutosGrade == p.CodProdutosGrade)
                         from pe in _db.TAB_ProdutosECommerce.Where(x => x.CodProdutos == p.Cod && x.CodECommerce == codEcommerce).DefaultIfEmpty()
                         from v in _db.TAB_ProdutosECommerceVariantes.Where(x => x.CodProdutosECommerce == pe.Cod && x.CodProdutosGradeTipo == gt.Cod).DefaultIfEmpty()
                         where p.ControlarGrade == 1 && ((integrados && v != null) || (naoIntegrados && v == null))
                         select new MV_Produtos
                         {
                             // Integrado and DataIntegracao come from the variant, not the product
                             // link. The PDV filter therefore compares the product's change date
                             // with each variant's integration date.
                             Cod = p.Cod,
                             CodProdutosGradeTipo = gt.Cod,
                             Produto = p.Descricao,
                             DescricaoEcommerce = pe.Descricao,
                             Referencia = p.Referencia,
                             Texto = p.Texto,
                             DescricaoReduzida = p.DescricaoReduzida,
                             Observacoes = p.Observacoes,
                             GrupoSimilaridade = p.GrupoSimilaridade,
                             CodCategorias = p.CodCategorias ?? 0,
                             CodProdutosGrupos = p.CodProdutosGrupos ?? 0,
                             CodProdutosMarcas = p.CodProdutosMarcas ?? 0,
                             Ativo = p.Ativo ?? false,
                             ControlarGrade = p.ControlarGrade ?? 0,
                             CodProdutosGrade = p.CodProdutosGrade ?? 0,
                             CodProdutosECommerce = pe == null ? 0 : pe.Cod,
                             CodigoProdutoIntegracao = pe.CodigoProdutoIntegracao,
                             CodigoVarianteIntegracao = v.CodigoVarianteIntegracao,
                             Grade = gt.Linha + " " + gt.Coluna,
                             Integrado = v != null,
                             ErroIntegracao = pe.ErroIntegracao,
                             DataIntegracao = v.DataIntegracao,
                             DataUltimaAlteracao = p.DataUltimaAlteracao,
                             Disponivel = 0
                         };

            var semGrade = RetornaQuerySemGradeSemDisponivel().Where(x => x.ControlarGrade != 1);
            // Integrados and NaoIntegrados filter the whole rows the same way as the variant rows.
            if (tipo == Tipo.Integrados)
                semGrade = semGrade.Where(x => x.Integrado);
            else if (tipo == Tipo.NaoIntegrados)
                semGrade = semGrade.Where(x => !x.Integrado);

            // Both projections set the same MV_Produtos members in the same order, which LINQ to
            // Entities requires to concatenate them. Only the grade rows get the filters here,
            // because semGrade already has them.
            return AdicionaFiltrosProdutosQuerySemGrade(grades).Concat(semGrade);
        }

        /// <summary>
        /// The rows with the store's available stock: a whole product's in every lot, a grade
        /// variant's in the lot of its grade (the grade type's code).
        /// </summary>
        private IQueryable<MV_Produtos> ComDisponivel(IQueryable<MV_Produtos> query, bool porLoteGrade)
        {
            // Stock rows for this store. porLoteGrade is passed on to decide how lots are
            // reported.
            var estoque = new EstoqueDisponivelECommerce(_ecommerce, porLoteGrade, _db).Query();

            // Every member is copied again so Disponivel can become a subquery per row.
            return from x in query
                   select new MV_Produtos
                   {
                       // Every member other than Disponivel is copied unchanged. A member missing
                       // here would reach the caller with its default value.
                       Cod = x.Cod,
                       CodProdutosGradeTipo = x.CodProdutosGradeTipo,
                       Produto = x.Produto,
                       DescricaoEcommerce = x.DescricaoEcommerce,
                       Referencia = x.Referencia,
                       Texto = x.Texto,
                       DescricaoReduzida = x.DescricaoReduzida,
                       Observacoes = x.Observacoes,
                       GrupoSimilaridade = x.GrupoSimilaridade,
                       CodCategorias = x.CodCategorias,
                       CodProdutosGrupos = x.CodProdutosGrupos,
                       CodProdutosMarcas = x.CodProdutosMarcas,
                       Ativo = x.Ativo,
                       ControlarGrade = x.ControlarGrade,
                       CodProdutosGrade = x.CodProdutosGrade,
                       CodProdutosECommerce = x.CodProdutosECommerce,
                       CodigoProdutoIntegracao = x.CodigoProdutoIntegracao,
                       CodigoVarianteIntegracao = x.CodigoVarianteIntegracao,
                       Grade = x.Grade,
                       Integrado = x.Integrado,
                       ErroIntegracao = x.ErroIntegracao,
                       DataIntegracao = x.DataIntegracao,
                       DataUltimaAlteracao = x.DataUltimaAlteracao,
                       Disponivel = (decimal?)estoque.Where(e => e.CodProdutos == x.Cod && (x.CodProdutosGradeTipo == 0 || e.LoteGrade == x.CodProdutosGradeTipo.ToString())).Sum(e => e.Saldo) ?? 0
                   };
        }

        /// <summary>
        /// The PDV sync takes only what is pending: never integrated, or changed after its last
        /// integration. The ERP's screen adds nothing.
        /// </summary>
        private Expression<Func<MV_Produtos, bool>> MontarFiltrosOrigem(FiltrosProdutosConsultar filtros, Expression<Func<MV_Produtos, bool>> predicate)
        {
            // A row with a null DataUltimaAlteracao fails the comparison, so it is sent only when
            // it was never integrated.
            if (filtros.Origem == Origem.PDVSinc)
                predicate = predicate.And(x => x.DataIntegracao == null || x.DataUltimaAlteracao > x.DataIntegracao);

            // Origins other than PDVSinc get the predicate back unchanged.
            return predicate;
        }
    }
}
