/*
 * Recomputes product sale prices from stored pricing rules and writes them to price tables through
 * one shared database context. The entry points AtualizarPrecosAutomaticamente and
 * AtualizaPrecosRegras fill a Parametros object and get candidate products from PegarProdutos.
 * Atualizar then narrows the rules, per product and target price table, through a chain of
 * filters, and AtualizaPreco computes and stores the price. OrdenarRegras puts a rule whose origin
 * table is written by another rule after that rule. A single Parametros instance is changed in
 * place across the loops (CodProdutos, Regra), so each call reads whatever the step just before it
 * set.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras
{
    public partial class AtualizaProdutosPreco
    {
        /// <summary>
        /// Every query here uses this context, and it is passed to the Preco and Grupo helpers;
        /// callers in this class call SaveChanges on it once per pass.
        /// </summary>
        DataBaseEntities _db;
        /// <summary>
        /// Without an argument a new context is created for this instance. Passing one makes the
        /// price writes share the caller's context.
        /// </summary>
        public AtualizaProdutosPreco(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// Needs parametros.Regra and parametros.CodProdutos set by the caller, and returns without
        /// writing when the mode is NaoAtualiza.
        /// </summary>
        public void AtualizaPreco(Parametros parametros)
        {
            if (parametros.ConfiguracaoAtualizarPrecos == ConfiguracaoAtualizarPrecosAutomaticamente.NaoAtualiza)
                return;

            decimal valorBase = default(decimal);
            decimal preco = default(decimal);
            decimal precoAtual = default(decimal);

            // Every percentage below is applied to this base value, which PegarValorBaseOrigem
            // returns for the current product and rule.
            valorBase = PegarValorBaseOrigem(parametros);

            decimal percentualDeve = 0;

            // With price composition on, the percentage is the sum of the rule's ICMS, commission,
            // administrative, freight, PIS/COFINS and margin percentages. Otherwise it is the
            // margin alone.
            if (parametros.UtilizarComposicaoPrecoVenda)
            {
                percentualDeve = parametros.Regra.PercentualICMS.Decimal()
                               + parametros.Regra.PercentualComissao.Decimal()
                               + parametros.Regra.PercentualDespesasAdministrativas.Decimal()
                               + parametros.Regra.PercentualFrete.Decimal()
                               + parametros.Regra.PercentualPisCofins.Decimal()
                               + parametros.Regra.PercentualMargem.Decimal();
            }
            else
                percentualDeve = parametros.Regra.PercentualMargem.Decimal();

            // MRK adds the percentage on top of the base, so base 100 at 30% gives 130.00. The
            // other branch divides by (1 - 30/100) and gives 142.857..., rounded to 142.86.
            if (parametros.TipoGeracaoPrecoVenda == Jalritor.ERP.Dominio.Repositorio.ModelERP.TipoGeracaoPrecoVenda.MRK)
            {
                preco = Math.Round(valorBase + ((valorBase * percentualDeve) / 100), 2);
            }
            else
            {
                preco = Math.Round(valorBase / (1 - (percentualDeve / 100)), 2);
            }

            // Only the first price row for this product and target table is read. A null Preco
            // counts as 0.
            var tabPreco = _db.TAB_ProdutosPrecos.Where(pp => pp.CodProdutos == parametros.CodProdutos && pp.CodProdutosPrecosTipos == parametros.Regra.CodProdutosPrecosTiposAtualizar)
            .Select(pp => new
            {
                Cod = pp.Cod,
                Preco = pp.Preco ?? 0
            }).FirstOrDefault();

            if (tabPreco != null)
            {
                precoAtual = tabPreco.Preco;
            }

            var gravar = true;

            // In positive-only mode a lower new price leaves the stored one as it is, and an equal
            // price is still written. With no row, precoAtual stays 0, so any price of zero or
            // more is written.
            if (parametros.ConfiguracaoAtualizarPrecos == ConfiguracaoAtualizarPrecosAutomaticamente.AtualizaSomenteVariacaoPositiva)
            {
                if (preco < precoAtual)
                {
                    gravar = false;
                }
            }

            if (gravar)
            {
                // Gravar gets true and the found row's Cod when a row exists, and false with Cod 0
                // when none does. The last argument is true in both calls.
                if (tabPreco != null)
                    new Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Preco(_db).Gravar(true, tabPreco.Cod, parametros.CodProdutos, parametros.Regra.CodProdutosPrecosTiposAtualizar, preco, true);

                else
                    new Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Preco(_db).Gravar(false, 0, parametros.CodProdutos, parametros.Regra.CodProdutosPrecosTiposAtualizar, preco, true);
            }

        }

        /// <summary>
        /// Breadth-first ordering. Rules with no origin table come first, and each rule is followed
        /// by the rules whose origin equals its target table. Example: A (origin null, target 1), B
        /// (origin 1, target 2), C (origin 2, target 3) and D (origin 9) come out as A, B, C, D.
        /// </summary>
        public List<MV_ProdutosPrecosRegras> OrdenarRegras(List<MV_ProdutosPrecosRegras> regras)
        {
            var core = regras.Where(r => (r.CodProdutosPrecosTiposOrigem == null)).ToList();

            // Marks each rule's Cod once it is queued. A rule reachable from two parents is then
            // added only once, and a cycle cannot loop forever.
            var processados = new HashSet<int>(core.Select(r => r.Cod));
            var fila = new Queue<MV_ProdutosPrecosRegras>(core);

            while (fila.Count > 0)
            {
                var regraAtual = fila.Dequeue();
                // Each pass rescans the whole list, so a rule becomes a child of the first queued
                // rule whose target table matches its origin.
                var filhas = regras
                    .Where(r => r.CodProdutosPrecosTiposOrigem == regraAtual.CodProdutosPrecosTiposAtualizar && !processados.Contains(r.Cod))
                    .ToList();

                foreach (var filha in filhas)
                {
                    core.Add(filha);
                    processados.Add(filha.Cod);
                    fila.Enqueue(filha);
                }
            }

            // caso existam regras desconectadas (sem regra de origem processada), adiciona no final
            core.AddRange(regras.Where(r => !processados.Contains(r.Cod)));
            // Every input rule appears exactly once in the result, but rules with no origin keep
            // their input order only among themselves.
            return core;
        }

        /// <summary>
        /// Applies only the rules whose Cod is in codigoRegras to every product each rule selects.
        /// Codes that match no rule are ignored, and the mode is forced to Atualiza, so the
        /// positive-only setting has no effect here.
        /// </summary>
        public void AtualizaPrecosRegras(List<int> codigoRegras)
        {
            var consultarRegras = new ConsultarProdutosPrecosRegras(_db);
            var parametros = new Parametros();
            parametros.Regras = consultarRegras.Consultar(null);

            parametros.Regras = parametros.Regras.Where(r => codigoRegras.Contains(r.Cod)).ToList();

            // Sorting is needed only when there is more than one rule and at least one of them
            // reads its base from another table.
            if (parametros.Regras.Count > 1 && parametros.Regras.Any(r => r.CodProdutosPrecosTiposOrigem != null))
            {
                parametros.Regras = OrdenarRegras(parametros.Regras);
            }

            // Both settings come from the general configuration once, before the loop, and
            // AtualizaPreco reads them for every product.
            parametros.TipoGeracaoPrecoVenda = _db.ConfGeral.TipoGeracaoPrecoVenda;
            parametros.UtilizarComposicaoPrecoVenda = _db.ConfGeral.UtilizarComposicaoPrecoVenda.Bool();

            parametros.ConfiguracaoAtualizarPrecos = ConfiguracaoAtualizarPrecosAutomaticamente.Atualiza;

            foreach (var regra in parametros.Regras)
            {
                parametros.Regra = regra;
                // Resetting to 0 makes PegarProdutos filter by the current rule's criteria instead
                // of the product left over from the previous rule.
                parametros.CodProdutos = 0;
                // CodNotas is never set here, so there is no invoice filter. Distinct is needed
                // because a product appears once per matching stock row.
                var produtos = PegarProdutos(parametros).Select(x => x.CodProdutos).Distinct().ToList();
                foreach (var codProdutos in produtos)
                {
                    parametros.CodProdutos = codProdutos;
                    AtualizaPreco(parametros);
                }
            }

            // Writes made by every rule and product are saved together in one call.
            _db.SaveChanges();
        }

        /// <summary>
        /// Lists candidate products with their group, brand, category, similarity group and stock
        /// type, plus the price types each already has. Either one product or the current rule's
        /// criteria restrict the list.
        /// </summary>
        public List<MV_ProdutosAtualizar> PegarProdutos(Parametros parametros)
        {
            // The allowed stock types come from every stored rule, not just the current one.
            var tiposEstoquePermitidos = _db.TAB_ProdutosPrecosRegras.Select(r => r.CodTiposEstoque).Distinct().ToList();

            // This is a left join to stock rows, but the next Where needs a stock type from the
            // list. Products with no stock row or a null type therefore drop out, and a product
            // with several stock rows yields one row for each.
            var consultaProdutos = _db.TAB_Produtos.SelectMany(
                prod => _db.TAB_ProdutosEstoque.Where(x => x.CodProdutos == prod.Cod).DefaultIfEmpty(),
                (prod, est) => new
                {
                    prod,
                    est
                })
            .Where(x => x.est.TipoEstoque.HasValue && tiposEstoquePermitidos.Contains((int)x.est.TipoEstoque.Value))
            .Select(p => new MV_ProdutosAtualizar()
            {
                CodProdutos = p.prod.Cod,
                CodEmpresas = parametros.CodEmpresas,
                CodProdutosGrupos = p.prod.CodProdutosGrupos ?? 0,
                CodProdutosMarcas = p.prod.CodProdutosMarcas ?? 0,
                CodProdutosCategoria = p.prod.CodCategorias ?? 0,
                GrupoSimilaridade = p.prod.GrupoSimilaridade,
                TipoEstoque = (int)(p.est.TipoEstoque ?? 0)
            });

            // When an invoice is given, only products that appear on its items are kept.
            if (parametros.CodNotas > 0)
            {
                var produtosDaNota = _db.TAB_NotasItens
                    .Join(_db.TAB_Notas, itn => itn.CodNotas, nt => nt.Cod, (itn, nt) => new { itn, nt })
                    .Where(x => x.itn.CodNotas == parametros.CodNotas)
                    .Select(x => x.itn.CodProdutos)
                    .ToList();

                // The cast to int? lets the comparison match the item list's element type.
                consultaProdutos = consultaProdutos.Where(p => produtosDaNota.Contains((int?)p.CodProdutos));
            }

            // The predicate starts as always true, and each And narrows it further. AsExpandable
            // below lets LinqKit expand the combined expression for the query provider.
            var where = PredicateBuilder.True<MV_ProdutosAtualizar>();

            // A specific product takes precedence, and the rule's criteria are then ignored.
            if (parametros.CodProdutos > 0)
            {
                where = where.And(p => p.CodProdutos == parametros.CodProdutos);
            }
            else if (parametros.Regra != null)
            {
                // Each rule group adds its own code and the codes RetornaGruposFilhos returns for
                // it. Any one of them matches, and separate criteria must all match.
                if (parametros.Regra.ProdutosPrecosRegrasGrupos.Any())
                {
                    var codGrupos = new List<int>();
                    var gInstance = new Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Grupo(_db);

                    foreach (var grupo in parametros.Regra.ProdutosPrecosRegrasGrupos)
                    {
                        codGrupos.Add(grupo.CodGrupos);
                        codGrupos.AddRange(gInstance.RetornaGruposFilhos(grupo.CodGrupos));
                    }

                    where = where.And(x => codGrupos.Contains(x.CodProdutosGrupos));
                }

                if (parametros.Regra.ProdutosPrecosRegrasProdutos.Any())
                {
                    // The list is copied into a local variable so the query captures plain codes
                    // rather than the rule's collection.
                    var produtos = parametros.Regra.ProdutosPrecosRegrasProdutos.Select(e => e.CodProdutos).ToList();
                    where = where.And(x => produtos.Contains(x.CodProdutos));
                }

                if (parametros.Regra.ProdutosPrecosRegrasMarcas.Any())
                {
                    var codMarcas = parametros.Regra.ProdutosPrecosRegrasMarcas.Select(e => e.CodMarcas).ToList();
                    where = where.And(x => codMarcas.Contains(x.CodProdutosMarcas));
                }

                if (parametros.Regra.ProdutosPrecosRegrasCategorias.Any())
                {
                    var codCategorias = parametros.Regra.ProdutosPrecosRegrasCategorias.Select(e => e.CodCategoria).ToList();
                    where = where.And(x => codCategorias.Contains(x.CodProdutosCategoria ?? 0));
                }

                if (parametros.Regra.ProdutosPrecosRegrasGrupoSimilaridade.Any())
                {
                    var grupoSimilaridade = parametros.Regra.ProdutosPrecosRegrasGrupoSimilaridade.Select(e => e.GrupoSimilaridade).ToList();
                    where = where.And(x => grupoSimilaridade.Contains(x.GrupoSimilaridade));
                }
            }

            // Distinct runs on the projected rows in the query, so rows with equal fields collapse
            // to one.
            List<MV_ProdutosAtualizar> produtos2 = consultaProdutos.AsExpandable().Where(where).Distinct().ToList();

            var codProdutos = produtos2.Select(p => p.CodProdutos).Distinct().ToList();

            // One query loads the price rows of all selected products, which are then matched to
            // each product in memory.
            var precos = _db.TAB_ProdutosPrecos.Where(x => codProdutos.Contains(x.CodProdutos)).Select(x => new
            {
                CodProdutos = x.CodProdutos,
                CodProdutosPrecosTipos = x.CodProdutosPrecosTipos
            }).ToList();

            foreach (var item in produtos2)
            {
                // The product ends up with the distinct price-table codes it already has rows in,
                // and an empty list when it has none.
                item.CodProdutosPrecosTipos = precos.Where(p => p.CodProdutos == item.CodProdutos).Select(p => p.CodProdutosPrecosTipos).Distinct().ToList();
            }

            if (parametros.Regra != null)
            {
                // Keeps only products that already have a price row in at least one of the rule's
                // price types. This check runs in memory after the query.
                if (parametros.Regra.ProdutosPrecosRegrasPrecosTipos.Any())
                {
                    var codPrecosTipos = parametros.Regra.ProdutosPrecosRegrasPrecosTipos.Select(e => e.CodPrecosTipos).ToList();

                    produtos2 = produtos2.Where(x => x.CodProdutosPrecosTipos != null && x.CodProdutosPrecosTipos.Any(tipo => codPrecosTipos.Contains(tipo))).ToList();
                }
            }

            return produtos2;
        }

        /// <summary>
        /// Resolves the mode from the general configuration when asked to, and returns an empty
        /// string on every path. It runs a component-based pass first when allowed and at least one
        /// stored rule uses components, and a normal pass after that.
        /// </summary>
        public string AtualizarPrecosAutomaticamente(int codNotas, int codEmpresas, ConfiguracaoAtualizarPrecosAutomaticamente configuracaoAtualizarPrecosAutomaticamente = ConfiguracaoAtualizarPrecosAutomaticamente.SegueConfiguradorGeral, int codProdutos = 0, List<MV_ProdutosPrecosRegras> regras = null, bool atualizarPrecoComBaseComponentesProduto = true, int codProdutosPrecosTiposAtualizarManual = 0)
        {
            if (configuracaoAtualizarPrecosAutomaticamente == ConfiguracaoAtualizarPrecosAutomaticamente.SegueConfiguradorGeral)
                configuracaoAtualizarPrecosAutomaticamente = _db.ConfGeral.AtualizarPrecosAutomaticamente;

            if (configuracaoAtualizarPrecosAutomaticamente == ConfiguracaoAtualizarPrecosAutomaticamente.NaoAtualiza)
                return string.Empty;

            // The company is taken from the invoice only when none was given.
            if (codEmpresas == 0 && codNotas > 0)
            {
                var nota = _db.TAB_Notas.Find(codNotas);
                codEmpresas = Evvavex.Util.ConversorHelper.Int(nota.CodEmpresas);
            }

            var parametros = new Parametros();
            parametros.CodEmpresas = codEmpresas;
            parametros.Regras = regras;
            parametros.CodProdutos = codProdutos;
            parametros.CodNotas = codNotas;
            parametros.CodProdutosPrecosTiposAtualizarManual = codProdutosPrecosTiposAtualizarManual;
            parametros.ConfiguracaoAtualizarPrecos = configuracaoAtualizarPrecosAutomaticamente;
            var produtos = PegarProdutos(parametros);
            // Checks all stored rules, not just those passed in, to decide whether the component
            // pass runs.
            var gerarRegraComComponentesProduto = _db.TAB_ProdutosPrecosRegras.Any(r => r.AtualizarPrecoComBaseComponentesProduto);
            if (atualizarPrecoComBaseComponentesProduto && gerarRegraComComponentesProduto)
            {
                // The component pass runs over the list PegarProdutosFinal builds from the
                // selected products and the company.
                parametros.Produtos = PegarProdutosFinal(produtos, parametros.CodEmpresas);
                parametros.AtualizarPrecoComBaseComponentesProduto = true;
                Atualizar(parametros);
            }

            // The flag is reset and the original product list restored for the second pass, which
            // always runs.
            parametros.AtualizarPrecoComBaseComponentesProduto = false;
            parametros.Produtos = produtos;
            // Restoring the caller's Regras keeps them for this pass. When none were given, Atualizar
            // reloads only the rules whose component flag matches the current pass.
            parametros.Regras = regras;
            Atualizar(parametros);
            return string.Empty;
        }

        /// <summary>
        /// Picks a rule for each product and target table, and writes a price unless RetornarRegra
        /// asks for the rule only. It returns that rule in that case and null otherwise.
        /// </summary>
        public MV_ProdutosPrecosRegras Atualizar(Parametros parametros)
        {
            if (parametros.ConfiguracaoAtualizarPrecos == ConfiguracaoAtualizarPrecosAutomaticamente.SegueConfiguradorGeral)
                parametros.ConfiguracaoAtualizarPrecos = _db.ConfGeral.AtualizarPrecosAutomaticamente;

            if (parametros.ConfiguracaoAtualizarPrecos == ConfiguracaoAtualizarPrecosAutomaticamente.NaoAtualiza)
                return null;

            // A list supplied by the caller is used as given, whatever its component flag.
            if (parametros.Regras == null)
            {
                var consultarRegras = new ConsultarProdutosPrecosRegras(_db);
                parametros.Regras = consultarRegras.Consultar(null).Where(x => x.AtualizarPrecoComBaseComponentesProduto == parametros.AtualizarPrecoComBaseComponentesProduto).ToList();
            }

            // When set, a single target table limits the rules to those that write it.
            if (parametros.CodProdutosPrecosTiposAtualizar > 0)
                parametros.Regras = parametros.Regras.Where(x => x.CodProdutosPrecosTiposAtualizar == parametros.CodProdutosPrecosTiposAtualizar).ToList();

            if (parametros.Regras == null || parametros.Regras.Count() == 0)
            {
                return null;
            }

            if (parametros.Regras.Count > 1 && parametros.Regras.Any(r => r.CodProdutosPrecosTiposOrigem != null))
            {
                parametros.Regras = OrdenarRegras(parametros.Regras);
            }

            var regras = new List<MV_ProdutosPrecosRegras>();

            parametros.TipoGeracaoPrecoVenda = _db.ConfGeral.TipoGeracaoPrecoVenda;
            parametros.UtilizarComposicaoPrecoVenda = _db.ConfGeral.UtilizarComposicaoPrecoVenda.Bool();

            // Each target table is handled once per product, with its own rule chosen from the
            // rules that write it.
            var tabelasAtualizar = parametros.Regras.Select(x => x.CodProdutosPrecosTiposAtualizar).Distinct().ToList();

            // Automatic change detection stays off during the loop and is turned back on before
            // each return below.
            _db.Configuration.AutoDetectChangesEnabled = false;

            foreach (var produto in parametros.Produtos)
            {
                parametros.CodProdutos = produto.CodProdutos;

                foreach (var tabelaAtualizar in tabelasAtualizar)
                {
                    // A manual target table skips every other table.
                    var tabelaManual = parametros.CodProdutosPrecosTiposAtualizarManual.Int();
                    if (tabelaManual > 0 && tabelaManual != tabelaAtualizar)
                        continue;

                    // Clearing the rule keeps a rule chosen for an earlier product or table from
                    // carrying over.
                    parametros.Regra = null;

                    var regrasTabela = parametros.Regras.Where(x => x.CodProdutosPrecosTiposAtualizar == tabelaAtualizar).ToList();

                    if (!regrasTabela.Any())
                        continue;

                    // Regra 1: empresa
                    var regras1 = regrasTabela.Where(r =>
                        r.ProdutosPrecosRegrasEmpresas.Any(e => e.CodEmpresas == parametros.CodEmpresas) ||
                        !r.ProdutosPrecosRegrasEmpresas.Any()).ToList();

                    // Each stage keeps the rules that list this product's value or leave that
                    // criterion empty, so a rule survives only if every criterion it fills
                    // matches. Example: R1 lists company 2 and R2 lists none, so for company 3
                    // only R2 remains.
                    if (regras1.Any()) regras = regras1;
                    else regras = regrasTabela.Where(r => !r.ProdutosPrecosRegrasEmpresas.Any()).ToList();

                    // Regra 2: produto
                    var regras2 = regras.Where(r =>
                        r.ProdutosPrecosRegrasProdutos.Any(p => p.CodProdutos == produto.CodProdutos) ||
                        !r.ProdutosPrecosRegrasProdutos.Any()).ToList();

                    if (regras2.Any()) regras = regras2;
                    else regras = regras.Where(r => !r.ProdutosPrecosRegrasProdutos.Any()).ToList();

                    // Regra 3: grupo

                    var grupos = new Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Grupo(_db).RetornaGruposPai(produto.CodProdutosGrupos);
                    // Rule groups are compared with the list RetornaGruposPai returns for the
                    // product's group, not only with the group itself.
                    var regras3 = regras.Where(r =>
                        r.ProdutosPrecosRegrasGrupos.Any(g => grupos.Contains(g.CodGrupos)) ||
                        !r.ProdutosPrecosRegrasGrupos.Any()).ToList();
                    if (regras3.Any()) regras = regras3;
                    else regras = regras.Where(r => !r.ProdutosPrecosRegrasGrupos.Any()).ToList();

                    // Regra 4: preços tipo
                    var regras4 = regras.Where(r =>
                        r.ProdutosPrecosRegrasPrecosTipos.Any(p => produto.CodProdutosPrecosTipos.Contains(p.CodPrecosTipos)) ||
                        !r.ProdutosPrecosRegrasPrecosTipos.Any()).ToList();

                    // This compares against the price types PegarProdutos attached to the product.
                    if (regras4.Any()) regras = regras4;
                    else regras = regras.Where(r => !r.ProdutosPrecosRegrasPrecosTipos.Any()).ToList();

                    // Regra 5: marca
                    var regras5 = regras.Where(r =>
                        r.ProdutosPrecosRegrasMarcas.Any(m => m.CodMarcas == produto.CodProdutosMarcas) ||
                        !r.ProdutosPrecosRegrasMarcas.Any()).ToList();

                    // Brand and category compare with the product's value, which was stored as 0
                    // when it was null.
                    if (regras5.Any()) regras = regras5;
                    else regras = regras.Where(r => !r.ProdutosPrecosRegrasMarcas.Any()).ToList();

                    // Regra 6: categoria
                    var regra6 = regras.Where(r =>
                        r.ProdutosPrecosRegrasCategorias.Any(c => c.CodCategoria == produto.CodProdutosCategoria) ||
                        !r.ProdutosPrecosRegrasCategorias.Any()).ToList();
                    if (regra6.Any()) regras = regra6;
                    else regras = regras.Where(r => !r.ProdutosPrecosRegrasCategorias.Any()).ToList();

                    // Regra 7: grupo similaridade
                    var regras7 = regras.Where(r =>
                        r.ProdutosPrecosRegrasGrupoSimilaridade.Any(g => g.GrupoSimilaridade == produto.GrupoSimilaridade) ||
                        !r.ProdutosPrecosRegrasGrupoSimilaridade.Any()).ToList();
                    // Similarity groups must be equal to the product's value.
                    if (regras7.Any()) regras = regras7;
                    else regras = regras.Where(r => !r.ProdutosPrecosRegrasGrupoSimilaridade.Any()).ToList();

                    // Regra 8: tipo de estoque
                    regras = regras.Where(r => r.CodTiposEstoque == produto.TipoEstoque).ToList();

                    // Stock type is the one criterion with no empty-means-any case. When several
                    // rules survive, the first in list order wins, which after OrdenarRegras is
                    // the earliest in dependency order.
                    var regra3 = regras.FirstOrDefault();
                    if (regra3 != null)
                    {
                        // With a manual table, a chosen rule that writes that table but reads from
                        // a different one ends the whole call. Pending writes are saved and null
                        // is returned, so later products are not processed.
                        if (tabelaManual > 0 && regra3.CodProdutosPrecosTiposOrigem.Int() != tabelaManual && regra3.CodProdutosPrecosTiposAtualizar.Int() == tabelaManual)
                        {
                            _db.SaveChanges();
                            _db.Configuration.AutoDetectChangesEnabled = true;
                            return null;
                        }
                        // The rule found for the first product and table is returned without
                        // writing a price or saving.
                        if (parametros.RetornarRegra)
                        {
                            parametros.Regra = regra3;
                            _db.Configuration.AutoDetectChangesEnabled = true;
                            return regra3;
                        }
                        parametros.Regra = regra3;
                        // Regra is set first because AtualizaPreco reads the rule from parametros.
                        AtualizaPreco(parametros);
                    }
                }
            }
            // Every price written in this pass is saved in a single call.
            _db.SaveChanges();
            _db.Configuration.AutoDetectChangesEnabled = true;
            return null;
        }
    }
}
