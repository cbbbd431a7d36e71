/*
 * Turns a typed or scanned code into ProdutoCodigoBarras rows from the database context. It tries
 * a label lookup first, then a product-code or barcode query, and can then validate the result.
 * GetProduto and GetProdutoPorReferencia return the first row of their list versions. Every public
 * lookup can pass its result through TestaProduto, which throws RegraDeNegocioException when
 * nothing was found, a product is inactive, or the active user's groups don't cover it. The query
 * builders compose LinqKit predicates over one of two projections: a product-and-group join, or
 * that join left-joined to barcodes. All methods share the one context held in _db.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using LinqKit;
using System;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    /// <summary>
    /// Holds no state but the context, so one instance can serve repeated lookups on that context.
    /// </summary>
    public class ConsultaProdutoCodigoBarras
    {
        /// <summary>
        /// Used by every query, by TestaProduto for configuration and active-user data, and handed
        /// to CodigodeBarras so label lookups read the same context.
        /// </summary>
        DataBaseEntities _db = null;
        /// <summary>
        /// Uses the caller's context when one is given, so lookups see that caller's data;
        /// otherwise it creates its own.
        /// </summary>
        public ConsultaProdutoCodigoBarras(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns the first row of GetProdutos, or null when that is null or empty. When
        /// testaProdutoAtivo_e_Existente is set, an empty list has already thrown inside
        /// GetProdutos.
        /// </summary>
        public ProdutoCodigoBarras GetProduto(string codigo, bool testaProdutoAtivo_e_Existente = true, bool apenasProdutoAtivo = false, bool pesquisaSomenteCodigoBarra = false, bool pesquisarCodigoBarrasEtiqueta = true, bool chamadaCDSeparacao = false, bool integrarDocumentosComProdutosInativos = false)
        {
            var produtosCodigoBarras = GetProdutos(codigo, testaProdutoAtivo_e_Existente, apenasProdutoAtivo, pesquisaSomenteCodigoBarra, pesquisarCodigoBarrasEtiqueta, chamadaCDSeparacao, integrarDocumentosComProdutosInativos);

            if (produtosCodigoBarras == null || produtosCodigoBarras.Count == 0)
                return null;

            return produtosCodigoBarras.FirstOrDefault();
        }

        /// <summary>
        /// The first stage that yields a product wins: a label lookup for codes of 8 or more
        /// characters, then a numeric query, then a scale-style code cut at '%'. Returns null for
        /// blank input and for non-numeric codes whose part before '%' isn't 13 or 14 numeric
        /// characters; in both cases no validation runs.
        /// </summary>
        public List<ProdutoCodigoBarras> GetProdutos(string codigo, bool testaProdutoAtivo_e_Existente = true, bool apenasProdutoAtivo = false, bool pesquisaSomenteCodigoBarra = false, bool pesquisarCodigoBarrasEtiqueta = true, bool chamadaCDSeparacao = false, bool integrarDocumentosComProdutosInativos = false)
        {
            if (string.IsNullOrWhiteSpace(codigo))
                return null;

            List<ProdutoCodigoBarras> produtosCodigoBarras = new List<ProdutoCodigoBarras>();
            ProdutoCodigoBarras produtoCodigoBarras = null;

            // Label stage: a found label either names a product reference or carries a barcode to
            // query, and only one product is kept from it.
            if (pesquisarCodigoBarrasEtiqueta && codigo.Length >= 8)
            {
                CodigodeBarras codigodeBarras = new CodigodeBarras(_db);
                BuscaCodigodeBarras etiqueta = codigodeBarras.Buscar(codigo);

                if (etiqueta != null)
                {
                    if (etiqueta.BuscarPor == CodigoBarrasEtiquetasBuscaPor.Referencia)
                    {
                        // When testaProdutoAtivo_e_Existente is set, GetProdutoPorReferencia
                        // throws if the reference has no product, so the fallback stages below are
                        // not reached in that case.
                        produtoCodigoBarras = GetProdutoPorReferencia(etiqueta.Referencia, testaProdutoAtivo_e_Existente, apenasProdutoAtivo, integrarDocumentosComProdutosInativos);
                    }
                    else
                    {
                        // Rows come ordered active first, so FirstOrDefault prefers an active
                        // product among several sharing the barcode.
                        var queryResult = MontaQueryCodigo(etiqueta.CodigoBarra, pesquisaSomenteCodigoBarra, apenasProdutoAtivo, chamadaCDSeparacao);
                        if (queryResult != null)
                            produtoCodigoBarras = queryResult.FirstOrDefault();
                    }

                    // Label values override the product's own only when present. A blank LoteGrade
                    // or a zero or negative price type, price, unit value or quantity leaves that
                    // field as loaded.
                    if (produtoCodigoBarras != null)
                    {
                        if (!string.IsNullOrWhiteSpace(etiqueta.LoteGrade))
                            produtoCodigoBarras.LoteGrade = etiqueta.LoteGrade;

                        if (etiqueta.CodProdutosPrecosTipos.Int() > 0)
                            produtoCodigoBarras.CodProdutosPrecosTipos = etiqueta.CodProdutosPrecosTipos.Int();

                        if (etiqueta.ValorCodigoBarra > 0)
                            produtoCodigoBarras.PrecoCodigoBarraVenda = etiqueta.ValorCodigoBarra;

                        if (etiqueta.ValorUnitario > 0)
                            produtoCodigoBarras.PrecoUnitarioVenda = etiqueta.ValorUnitario;

                        if (etiqueta.QuantidadeProduto > 0)
                            produtoCodigoBarras.QuantidadeVenda = etiqueta.QuantidadeProduto;
                    }
                }
            }

            // Fallback when the label stage was skipped, found no label, or its label matched no
            // product.
            if (produtoCodigoBarras == null)
            {
                if (codigo.IsNumeric())
                {
                    // Unlike the label stage, every matching row is returned here, not just the
                    // first.
                    var queryResult = MontaQueryCodigo(codigo, pesquisaSomenteCodigoBarra, apenasProdutoAtivo, chamadaCDSeparacao);
                    if (queryResult != null)
                        produtosCodigoBarras = queryResult.ToList();
                }
                else
                {
                    // retirar a quantidade caso seja uma balança gravada
                    string codigoPesquisa = codigo.Split(char.Parse("%"))[0];
                    // For example, "7891234567895%2" gives "7891234567895", which has 13
                    // characters and is queried, while "ABC%2" gives "ABC" and the method returns
                    // null.
                    if (codigoPesquisa.IsNumeric() && (codigoPesquisa.Length == 13 || codigoPesquisa.Length == 14))
                    {
                        var queryResult = MontaQueryCodigo(codigoPesquisa, pesquisaSomenteCodigoBarra, apenasProdutoAtivo, chamadaCDSeparacao);
                        if (queryResult != null)
                            produtosCodigoBarras = queryResult.ToList();
                    }
                    else
                        return null;
                }
            }
            else
            {
                // The label-resolved product becomes the only element of the list.
                produtosCodigoBarras.Add(produtoCodigoBarras);
            }

            // Validation covers the whole list. An empty list, including one left empty because
            // MontaQueryCodigo returned null, throws as not registered.
            if (testaProdutoAtivo_e_Existente)
                TestaProduto(produtosCodigoBarras, integrarDocumentosComProdutosInativos);

            return produtosCodigoBarras;
        }

        public ProdutoCodigoBarras GetProdutoPorReferencia(string referencia, bool testaProdutoAtivo_e_Existente = true, bool apenasProdutoAtivo = false, bool integrarDocumentosComProdutosInativos = false)
        {
            var produtosCodigoBarras = GetProdutosPorReferencia(referencia, testaProdutoAtivo_e_Existente, apenasProdutoAtivo, integrarDocumentosComProdutosInativos);
            if (produtosCodigoBarras == null || produtosCodigoBarras.Count == 0)
                return null;

            return produtosCodigoBarras.FirstOrDefault();
        }

        /// <summary>
        /// Matches Referencia exactly through the product-only projection. referencia is not
        /// checked for blank before the query runs.
        /// </summary>
        public List<ProdutoCodigoBarras> GetProdutosPorReferencia(string referencia, bool testaProdutoAtivo_e_Existente = true, bool apenasProdutoAtivo = false, bool integrarDocumentosComProdutosInativos = false)
        {
            var result = MontaQueryReferencia(referencia, apenasProdutoAtivo);
            List<ProdutoCodigoBarras> produtosCodigoBarras = result.ToList();
            if (testaProdutoAtivo_e_Existente)
                TestaProduto(produtosCodigoBarras, integrarDocumentosComProdutosInativos);

            return produtosCodigoBarras;
        }

        /// <summary>
        /// Takes the first product with this CodExterno from an unordered query. A missing product
        /// is passed on as an empty list, so TestaProduto reports it as not registered.
        /// </summary>
        public ProdutoCodigoBarras GetProdutoPorCodigoExterno(int codigoExterno, bool testaProdutoAtivo_e_Existente = true, bool apenasProdutoAtivo = false, bool integrarDocumentosComProdutosInativos = false)
        {
            var result = MontaQueryCodigoExterno(codigoExterno, apenasProdutoAtivo);
            ProdutoCodigoBarras produtoCodigoBarras = result.FirstOrDefault();
            if (testaProdutoAtivo_e_Existente)
                TestaProduto(produtoCodigoBarras == null ? new List<ProdutoCodigoBarras>() : new List<ProdutoCodigoBarras>() { produtoCodigoBarras }, integrarDocumentosComProdutosInativos);

            return produtoCodigoBarras;
        }

        /// <summary>
        /// Checks run in order (existence, active state, then the employee-group restriction), and
        /// the first failing check throws.
        /// </summary>
        private void TestaProduto(List<ProdutoCodigoBarras> produtosCodigoBarras, bool integrarDocumentosComProdutosInativos = false)
        {
            if (produtosCodigoBarras == null || produtosCodigoBarras.Count == 0)
                throw new RegraDeNegocioException("Produto pesquisado não está cadastrado.");

            // One inactive row fails the whole lookup even if other rows are active, unless
            // integrarDocumentosComProdutosInativos is set.
            if (!integrarDocumentosComProdutosInativos && produtosCodigoBarras.Any(x => !x.Ativo))
                throw new RegraDeNegocioException("Produto pesquisado não está ATIVO. Verifique o campo ATIVO do cadastro do produto.");

            //CONTROLE DE GRUPOS PARA USUÁRIO VER APENAS GRUPO DO SETOR DO FUNCIONÁRIO
            if (_db.ConfGeral.UsarControleVendedorGrupos.Bool() && _db.UsuarioAtivo.CodFuncionarios > 0)
            {
                //PEGA OS CODGRUPO DOS PRODUTOSCODIGOSBARRAS PARA FILTRAR OS PRODUTOS DO USUARIO
                var queryProdutosGruposFuncionarios = _db.TAB_FuncionariosProdutosGrupos.Join(_db.TAB_Usuarios,
                                                                                                fpg => fpg.CodFuncionarios,
                                                                                                u => u.CodFuncionarios,
                                                                                                (fpg, u) => new { fpg, u }).Where(h => h.u.Cod == _db.UsuarioAtivo.Cod).Select(h => h.fpg.CodProdutosGrupos);

                // Passes when at least one product's Grupo is among the active user's employee
                // groups. The inner query is an IQueryable, so it runs against the database for
                // each product checked until one matches.
                if (!produtosCodigoBarras.Any(x => queryProdutosGruposFuncionarios.Any(y => y.Value == x.Grupo)))
                    throw new RegraDeNegocioException("Produto/grupo não liberado para o usuário.");
            }
        }

        /// <summary>
        /// Builds the query for a numeric code and returns null for blank or non-numeric input. A
        /// code of 8 or more characters is kept as a barcode candidate in its original form, and
        /// its RemoveZerosEsquerda result is kept too when that is still 8 or more characters;
        /// shorter results are read as a product code.
        /// </summary>
        private IQueryable<ProdutoCodigoBarras> MontaQueryCodigo(string codigoPesquisa, bool pesquisaSomenteCodigoBarra, bool apenasProdutoAtivo, bool chamadaCDSeparacao)
        {
            if (string.IsNullOrWhiteSpace(codigoPesquisa) || !codigoPesquisa.IsNumeric())
                return null;

            bool codigoProdutoInformado = false;

            // Setting 1 makes barcode matches exact; any other value matches barcodes that start
            // with the searched code.
            bool quantidadeCodigoEan = _db.ConfGeral.TipoPesquisaPeloCodigodeBarras.GetValueOrDefault() == 1;

            int codProduto = 0;
            string codigoBarras = string.Empty;
            string codigoBarrasOriginalPesquisa = string.Empty;

            // Saved before trimming so a barcode stored with its leading characters can still
            // match.
            if (codigoPesquisa.Length >= 8)
                codigoBarrasOriginalPesquisa = codigoPesquisa;

            codigoPesquisa = codigoPesquisa.RemoveZerosEsquerda();

            if (codigoPesquisa.Length >= 8)
                codigoBarras = codigoPesquisa;
            else
            {
                // Example: if trimming turns an 8-character input into "1234", codProduto becomes
                // 1234 while the original 8 characters stay a barcode candidate, so the query
                // below tries both.
                codProduto = codigoPesquisa.Int();

                // Short codes are refused when separation requires barcodes, before any query is
                // built.
                if (pesquisaSomenteCodigoBarra && chamadaCDSeparacao)
                    throw new RegraDeNegocioException("É obrigatório que a separação seja realizada utilizando o código de barras dos produtos.");
            }

            // Stays this empty in-memory sequence when neither branch below applies, that is, a
            // short input whose codProduto is not positive without pesquisaSomenteCodigoBarra, so
            // the result is empty.
            IQueryable<ProdutoCodigoBarras> query = Enumerable.Empty<ProdutoCodigoBarras>().AsQueryable();

            // PredicateBuilder.True starts a neutral predicate that the And and Or calls below
            // extend.
            System.Linq.Expressions.Expression<Func<ProdutoCodigoBarras, bool>> where = PredicateBuilder.True<ProdutoCodigoBarras>();

            if (codProduto > 0)
            {
                // A short input has no barcode candidate, so only the product projection is
                // searched by Cod.
                if (string.IsNullOrEmpty(codigoBarrasOriginalPesquisa))
                {
                    query = IniciaQueryProduto();
                    where = where.And(x => x.Cod == codProduto);
                }
                else
                {
                    // This projection yields one row per barcode, so a product matched by Cod can
                    // appear once for each of its barcodes.
                    query = IniciaQueryProdutoCodigoBarra();

                    if (quantidadeCodigoEan)
                        where = where.And(x => x.Cod == codProduto || x.CodigoBarra.Equals(codigoBarrasOriginalPesquisa));
                    else
                        where = where.And(x => x.Cod == codProduto || x.CodigoBarra.StartsWith(codigoBarrasOriginalPesquisa));
                }

                codigoProdutoInformado = true;
            }
            else if (!string.IsNullOrEmpty(codigoBarras) || !string.IsNullOrEmpty(codigoBarrasOriginalPesquisa) || pesquisaSomenteCodigoBarra)
            {
                // Both the trimmed and the original form are tried, covering barcodes stored with
                // or without leading characters.
                query = IniciaQueryProdutoCodigoBarra();
                if (quantidadeCodigoEan)
                    where = where.And(x => x.CodigoBarra.Equals(codigoBarras) || x.CodigoBarra.Equals(codigoBarrasOriginalPesquisa));
                else
                    where = where.And(x => x.CodigoBarra.StartsWith(codigoBarras) || x.CodigoBarra.StartsWith(codigoBarrasOriginalPesquisa));


                // Or wraps everything composed so far, so a product whose Cod as text equals the
                // trimmed code also matches; the active filter added later still applies to both
                // sides.
                if (!pesquisaSomenteCodigoBarra)
                    where = where.Or(x => x.Cod.ToString().Equals(codigoBarras));

                codigoProdutoInformado = true;
            }

            // Reached only when neither branch applied, keeping the predicate on product code.
            if (!codigoProdutoInformado)
                where = where.And(x => x.Cod == codProduto);

            if (apenasProdutoAtivo)
                where = where.And(x => x.Ativo == true);

            // AsExpandable lets LinqKit expand the composed predicate before the query provider
            // translates it.
            query = query.AsExpandable().Where(where);
            // Descending on a bool puts true first, so active products lead the results.
            return query.OrderByDescending(x => x.Ativo);
        }

        private IQueryable<ProdutoCodigoBarras> MontaQueryReferencia(string referencia, bool apenasProdutoAtivo)
        {
            IQueryable<ProdutoCodigoBarras> query = Enumerable.Empty<ProdutoCodigoBarras>().AsQueryable();
            System.Linq.Expressions.Expression<Func<ProdutoCodigoBarras, bool>> where = PredicateBuilder.True<ProdutoCodigoBarras>();

            // Replaces the empty sequence at once; references are searched only in the product
            // projection.
            query = IniciaQueryProduto();
            where = where.And(x => x.Referencia.Equals(referencia));
            if (apenasProdutoAtivo)
                where = where.And(x => x.Ativo == true);

            query = query.AsExpandable().Where(where);
            return query.OrderByDescending(x => x.Ativo);
        }

        /// <summary>
        /// Same composition as MontaQueryReferencia, but left unordered.
        /// </summary>
        private IQueryable<ProdutoCodigoBarras> MontaQueryCodigoExterno(int codigoExterno, bool apenasProdutoAtivo)
        {
            IQueryable<ProdutoCodigoBarras> query = Enumerable.Empty<ProdutoCodigoBarras>().AsQueryable();
            System.Linq.Expressions.Expression<Func<ProdutoCodigoBarras, bool>> where = PredicateBuilder.True<ProdutoCodigoBarras>();

            query = IniciaQueryProduto();
            where = where.And(x => x.CodExterno == codigoExterno);
            if (apenasProdutoAtivo)
                where = where.And(x => x.Ativo == true);

            query = query.AsExpandable().Where(where);
            return query;
        }

        private IQueryable<ProdutoCodigoBarras> IniciaQueryProduto()
        {
            // Inner join, so a product without a matching group row is never returned.
            // PermiteVendaFracionada is true only when the stored value equals
            // TipoConfirmacao.Sim, and Servico compares the group's Familia with a fixed code.
            return _db.TAB_Produtos
                        .Join(_db.TAB_ProdutosGrupos,
                        prod => prod.CodProdutosGrupos,
                        grup => grup.Cod,
                        (prod, grup) => new ProdutoCodigoBarras()
                        {
                            Cod = prod.Cod,
                            Grupo = prod.CodProdutosGrupos.Coalesce(),
                            Ativo = prod.Ativo.Coalesce(false),
                            Referencia = prod.Referencia,
                            Descricao = prod.Descricao,
                            PermiteAlterarDescricao = prod.PermiteAlterarDescricao.Coalesce(),
                            PermiteVendaFracionada = prod.PermiteVendaFracionada.Coalesce(0) == (int)TipoConfirmacao.Sim,
                            Servico = grup.Familia.Equals("09"),
                            CodExterno = prod.CodExterno,
                            UnidadeVenda = prod.UnidadeVenda
                        })
                        ;
        }

        private IQueryable<ProdutoCodigoBarras> IniciaQueryProdutoCodigoBarra()
        {
            // Left join through DefaultIfEmpty: each barcode gives a row, and a product with none
            // still gives one row with a null CodigoBarra. LoteGrade is the grade type code as
            // text, or empty when there is none.
            return
                (
                from prod in _db.TAB_Produtos
                join grup in _db.TAB_ProdutosGrupos
                   on prod.CodProdutosGrupos equals grup.Cod
                from bar in _db.TAB_ProdutosCodigoBarra.Where(x => x.CodProdutos == (int?)prod.Cod).DefaultIfEmpty()
                select new ProdutoCodigoBarras()
                {
                    Cod = prod.Cod,
                    Ativo = prod.Ativo.Coalesce(false),
                    Referencia = prod.Referencia,
                    Grupo = prod.CodProdutosGrupos.Coalesce(),
                    Descricao = prod.Descricao,
                    PermiteAlterarDescricao = prod.PermiteAlterarDescricao.Coalesce(),
                    PermiteVendaFracionada = prod.PermiteVendaFracionada.Coalesce(0) == (int)TipoConfirmacao.Sim,
                    Servico = grup.Familia.Equals("09"),
                    CodExterno = prod.CodExterno,
                    UnidadeVenda = prod.UnidadeVenda,
                    CodigoBarra = bar.CodigoBarra,
                    LoteGrade = bar.CodProdutosGradeTipo == null ? string.Empty : bar.CodProdutosGradeTipo.ToString()
                }
                );
        }
    }
}
