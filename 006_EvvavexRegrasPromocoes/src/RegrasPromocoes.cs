/*
 * Works out which promotion rules apply to sale items and returns one RegrasRetorno row per
 * affected item, with the rule code and discount to use. RetornaRegrasPromocoes keeps only active,
 * in-period rules and matches per-product rules first. The products those rules claim are then
 * excluded from the group/brand/price-table pass, so no product gets a rule from both passes. Both
 * passes send each winning rule to AdicionaItemRetorno, which checks the rule's promotional
 * balance through the BuscaQuantidadeVendida event and its limits through ValidaRegra, throwing an
 * Exception when a limit is broken. The caller supplies sold quantities and the group hierarchy by
 * handling the two events.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.RegrasPromocoes.Util;
using Evvavex.RegrasPromocoes.Entidades;

namespace Evvavex.RegrasPromocoes
{
    /// <summary>
    /// Mediator
    /// </summary>
    public class RegrasPromocoes
    {
        /// <summary>
        /// Raised by AdicionaItemRetorno when a rule caps its promotional quantity. The handler
        /// must set QuantidadeVendida for the rule code and sale item keys carried in the args, and
        /// that value is subtracted from the cap.
        /// </summary>
        public delegate void BuscaQuantidadeVendidaEventHandler(object sender, BuscaQuantidadeVendidaEventArgs e);
        public event BuscaQuantidadeVendidaEventHandler BuscaQuantidadeVendida;
        /// <summary>
        /// Raised once per group pass that still has unclaimed products. The handler fills
        /// ProdutosGrupos with the group tree (Cod and CodGrupoPai), which is used to climb to
        /// parent groups when a group has no rule of its own.
        /// </summary>
        public delegate void BuscaProdutosGruposEventHandler(object sender, BuscaProdutosGruposEventArgs e);
        public event BuscaProdutosGruposEventHandler BuscaProdutosGrupos;

        /// <summary>
        /// Retorna a lista de regras de promoção
        /// </summary>
        public List<RegrasRetorno> RetornaRegrasPromocoes(List<Itens> itens, List<Regras> regras, DateTime dataVencimentoPrazoMaximo, Enumerados.ValidarQuantidadeItens validarQuantidadeItens)
        {
            List<RegrasRetorno> result = new List<RegrasRetorno>();

            // NaoValidar skips all work, so the caller gets an empty list and no exceptions.
            if (validarQuantidadeItens == Enumerados.ValidarQuantidadeItens.NaoValidar)
                return result;

            // From here on only active rules whose period covers today are visible. This is also
            // why ValidarPrazoMaximo treats a code missing from this list as inactive or expired.
            regras = RetornaRegrasValidas(regras);

            // The check runs after filtering, so a list holding only expired or inactive rules
            // also returns empty.
            if (itens.Count == 0 || regras.Count == 0)
                return result;

            // Primeiro devem ser selecionadas as regras por produto
            if (validarQuantidadeItens == Enumerados.ValidarQuantidadeItens.ValidarSomentePrazoMaximo)
            {
                // This mode only rechecks rules already on the items, and that check may throw. It
                // never assigns new rules, so it returns empty.
                ValidarPrazoMaximo(itens, regras, dataVencimentoPrazoMaximo);
                return result;
            }
            result.AddRange(RetornaRegrasPorProduto(itens, regras, dataVencimentoPrazoMaximo, validarQuantidadeItens));

            //Deve ser carregada a lista de produtos que já foram referenciados para que,
            //caso o mesmo produto esteja na regra de grupo produto ele não seja desconsiderado
            List<int> codProdutos = result.Select(x => x.CodProdutos).ToList();

            // Depois deve ser selecionada as regras por grupos de produtos
            result.AddRange(RetornaRegrasPorGrupoProdutos(itens, regras, dataVencimentoPrazoMaximo, validarQuantidadeItens, codProdutos));
            // When neither pass matched anything, the items still carrying a rule code get rows
            // built from a blank Regras. Those rows carry the blank rule's code and discounts
            // instead of the old ones. DateTime.MinValue turns off any prazo check, and
            // chavesRegistro holds the keys of every item, not just these.
            if (result.Count == 0)
            {
                List<Itens> itensSemPromocao = (from x in itens where x.CodRegrasPromocoes > 0 select x).ToList();
                List<int> chavesRegistro = (from x in itens select x.ChaveRegistro).ToList();
                result.AddRange(AdicionaItemRetorno(new Regras(), DateTime.MinValue, Enumerados.ValidarQuantidadeItens.NaoValidar, 0, 0, "", itensSemPromocao, chavesRegistro));
            }
            return result;
        }

        /// <summary>
        /// Retorna as regras que devem ser adicionadas aos produtos
        /// </summary>
        List<RegrasRetorno> RetornaRegrasPorProduto(List<Itens> itens, List<Entidades.Regras> regras, DateTime dataVencimentoPrazoMaximo, Enumerados.ValidarQuantidadeItens validarQuantidadeItens)
        {
            List<RegrasRetorno> regrasRetorno = new List<RegrasRetorno>();
            List<int> produtosDesconsiderar = new List<int>();

            // Combinations are processed in the order returned. A product matched under one
            // combination goes into produtosDesconsiderar and is left out of the grouping for
            // later combinations.
            List<Entidades.MV_RegrasCombinacoesProdutos> reglas = CarregaCombinacoesProdutos(regras);

            foreach (Entidades.MV_RegrasCombinacoesProdutos combinacoesProduto in reglas)
            {
                // Quantities are summed per product and price table. CodTabelaPrecoFiltro is the
                // price table only when the combination uses one, and 0 otherwise, so in that case
                // only rules whose CodProdutosPrecosTipos is 0 match.
                var produtos = itens.Where(x => !produtosDesconsiderar.Contains(x.CodProdutos))
                                    .GroupBy(x => new { x.CodProdutos, CodTabelaPreco = x.CodProdutosPrecosTipos,
                                        CodTabelaPrecoFiltro = combinacoesProduto.CodProdutosPrecosTipos > 0 ? x.CodProdutosPrecosTipos : 0 })
                                    .Select(gr => new { Cod = gr.Key.CodProdutos, gr.Key.CodTabelaPreco,
                                                        gr.Key.CodTabelaPrecoFiltro,
                                                        Descricao = gr.FirstOrDefault().DescricaoProduto,
                                                        Quantidade = gr.Sum(g => g.Quantidade) })
                                    .ToList();

                foreach (var prod in produtos)
                {
                    // Sorting by QuantidadeMinima descending makes the first satisfied rule the
                    // highest threshold reached. Example: with rules of minimum 10 and 5 and a
                    // summed quantity of 7, the 10 fails, the 5 applies and the loop stops.
                    var regrasOrdenadas = regras.Where(x => x.CodProdutos == prod.Cod && x.CodProdutosPrecosTipos == prod.CodTabelaPrecoFiltro).OrderByDescending(x => x.QuantidadeMinima).ToList();
                    foreach (var regra in regrasOrdenadas)
                    {
                        if (regra.QuantidadeMinima <= prod.Quantidade)
                        {
                            // Rows go to the items of this product and its actual price table,
                            // while chaves passes every sale item key to the
                            // BuscaQuantidadeVendida handler.
                            var itensRetorno = itens.Where(x => x.CodProdutos == prod.Cod && x.CodProdutosPrecosTipos == prod.CodTabelaPreco).ToList();
                            var chaves = itens.Select(x => x.ChaveRegistro).ToList();
                            regrasRetorno.AddRange(AdicionaItemRetorno(regra, dataVencimentoPrazoMaximo, validarQuantidadeItens, prod.Quantidade, prod.Cod, prod.Descricao, itensRetorno, chaves));
                            // Marking the product affects only later combinations, since the
                            // current produtos list is already built.
                            produtosDesconsiderar.Add(prod.Cod);
                            break;
                        }
                    }
                }
            }

            return regrasRetorno;
        }

        /// <summary>
        /// Retorna as regras que devem ser adicionadas aos grupos de produtos
        /// </summary>
        List<RegrasRetorno> RetornaRegrasPorGrupoProdutos(List<Itens> itens, List<Entidades.Regras> regras, DateTime dataVencimentoPrazoMaximo, Enumerados.ValidarQuantidadeItens validarQuantidadeItens, List<int> codProdutosIgnorar)
        {
            List<RegrasRetorno> regrasRetorno = new List<RegrasRetorno>();
            List<Itens> itensAjusteQuantidade = new List<Itens>();
            
            // Returns early when every item's product was already claimed by a product rule, which
            // also avoids raising BuscaProdutosGrupos.
            if (!itens.Where(x => !codProdutosIgnorar.Contains(x.CodProdutos)).Any())
                return regrasRetorno;
            
            // If no handler is attached, the args are left as constructed.
            BuscaProdutosGruposEventArgs e = new BuscaProdutosGruposEventArgs();
            BuscaProdutosGrupos?.Invoke(this, e);
            List<ProdutosGrupos> produtosGruposEstrutura = e.ProdutosGrupos;
            
            //verifica se tem combinações de grupo na regra abaixo
            List<Entidades.MV_RegrasCombinacoesGrupos> reglas = CarregaCombinacoesGrupos(regras);
            foreach (Entidades.MV_RegrasCombinacoesGrupos combinacoesGrupo in reglas)
            {
                // Each combination flag equal to 1 puts the item's group, brand or price table
                // into the matching key; otherwise that part of the key is 0, which matches rules
                // that leave the field at 0. The actual values are kept too, so rows can later go
                // back to the right items. codProdutosIgnorar is read when ToList runs, so
                // products claimed in an earlier combination drop out here.
                var produtos = itens.GroupBy(x => new { 
                                        x.CodProdutos,
                                        CodProdutosGruposFiltro = combinacoesGrupo.CodProdutosGrupos == 1 ? x.CodProdutosGrupos : 0,
                                        CodMarcaFiltro = combinacoesGrupo.CodProdutosMarcas == 1 ? x.CodProdutosMarcas : 0,
                                        CodTabelaPrecoFiltro = combinacoesGrupo.CodProdutosPrecosTipos == 1 ? x.CodProdutosPrecosTipos : 0,
                                        CodTabelaPreco = x.CodProdutosPrecosTipos,
                                        x.CodProdutosGrupos,
                                        CodMarca = x.CodProdutosMarcas
                                        })
                               .Where(x => !codProdutosIgnorar.Contains(x.Key.CodProdutos))
                               .Select(gr => new {  gr.Key.CodProdutosGruposFiltro,
                                                    gr.Key.CodProdutosGrupos,
                                                    gr.Key.CodMarcaFiltro,
                                                    gr.Key.CodMarca,
                                                    gr.Key.CodTabelaPrecoFiltro,
                                                    gr.Key.CodTabelaPreco,
                                                    gr.Key.CodProdutos,
                                                    DescricaoProduto = gr.FirstOrDefault().DescricaoProduto,
                                                    Quantidade = gr.Sum(g => g.Quantidade) })
                                .ToList();

                if (!produtos.Any()){
                    continue;
                }
          
                // Groups whose key has no group, brand or price-table part cannot match a group
                // rule and are skipped.
                var produtosCombinacoes = produtos.Where(x => x.CodProdutosGruposFiltro > 0 || x.CodMarcaFiltro > 0 || x.CodTabelaPrecoFiltro > 0).ToList();

                foreach(var prod in produtosCombinacoes){

                    // Candidates are only rules with no product (CodProdutos 0) whose group, brand
                    // and price table all match the key exactly.
                    List<Entidades.Regras> regrasOrdenadas = regras.Where(x => x.CodProdutos == 0 && x.CodProdutosGrupos == prod.CodProdutosGruposFiltro && x.CodProdutosMarcas == prod.CodMarcaFiltro && x.CodProdutosPrecosTipos == prod.CodTabelaPrecoFiltro).OrderByDescending(x => x.QuantidadeMinima).ToList();
                    
                    if (!regrasOrdenadas.Any()){
                        //se tem grupo na regra e não foi encontrado regras para ele, deve fazer uma busca no grupo pai 
                        //verificando se não tem regra para o grupo pai.
                        if (prod.CodProdutosGrupos > 0){
                            // The climb starts at the parent of the key's group. A group missing
                            // from the tree, or a null parent, yields 0, which ends the loop.
                            // Example: for group 7 with parent 3, where group 3 has a null parent,
                            // the rules for 3 are tried and then codGrupo becomes 0.
                            int codGrupo = produtosGruposEstrutura.Where(x => x.Cod == prod.CodProdutosGruposFiltro).Select(x => x.CodGrupoPai.GetValueOrDefault()).FirstOrDefault();

                            while (codGrupo != 0){

                                regrasOrdenadas = regras.Where(x => x.CodProdutosGrupos == codGrupo && x.CodProdutosMarcas == prod.CodMarcaFiltro && x.CodProdutosPrecosTipos == prod.CodTabelaPrecoFiltro).OrderByDescending(x => x.QuantidadeMinima).ToList();
                                if (regrasOrdenadas.Count > 0)
                                {
                                    // The entry records the ancestor as its group filter, so the
                                    // second loop totals and prices it with the ancestor's rules.
                                    // Adding the product to codProdutosIgnorar keeps later
                                    // combinations from claiming it again.
                                    itensAjusteQuantidade.Add(new Entidades.Itens { CodProdutosGrupos = prod.CodProdutosGrupos, CodProdutosMarcas = prod.CodMarca, CodProdutosPrecosTipos = prod.CodTabelaPreco,
                                                                                    CodProdutosGruposFiltro = codGrupo, CodProdutosMarcasFiltro = prod.CodMarcaFiltro, CodProdutosPrecosTiposFiltro = prod.CodTabelaPrecoFiltro,
                                                                                    CodProdutos = prod.CodProdutos, DescricaoProduto = prod.DescricaoProduto, Quantidade = prod.Quantidade });
                                    codProdutosIgnorar.Add(prod.CodProdutos);
                                    break;
                                }
                                codGrupo = produtosGruposEstrutura.Where(x => x.Cod == codGrupo).Select(x => x.CodGrupoPai.GetValueOrDefault()).FirstOrDefault();
                            }
                        }
                    }else{
                        itensAjusteQuantidade.Add(new Entidades.Itens { CodProdutosGrupos = prod.CodProdutosGrupos, CodProdutosMarcas = prod.CodMarca, CodProdutosPrecosTipos = prod.CodTabelaPreco,
                                                                        CodProdutosGruposFiltro = prod.CodProdutosGruposFiltro, CodProdutosMarcasFiltro = prod.CodMarcaFiltro, CodProdutosPrecosTiposFiltro = prod.CodTabelaPrecoFiltro,
                                                                        CodProdutos = prod.CodProdutos, DescricaoProduto = prod.DescricaoProduto, Quantidade = prod.Quantidade });
                        codProdutosIgnorar.Add(prod.CodProdutos);
                    }
                }               
            }
            // Every recorded entry is priced against the rules of its filter key. Totals are taken
            // over all entries sharing that key, so several products in one group can reach a
            // minimum together.
            foreach (var grupo in itensAjusteQuantidade)
            {
                // The second OrderByDescending replaces the first as the primary key. Because LINQ
                // ordering is stable, rules with ConsiderarRegraPorProduto come first, and each
                // part stays sorted by QuantidadeMinima descending.
                var regrasOrdenadas = regras.Where(x => x.CodProdutos == 0 &&
                                                        x.CodProdutosGrupos == grupo.CodProdutosGruposFiltro &&
                                                        x.CodProdutosMarcas == grupo.CodProdutosMarcasFiltro &&
                                                        x.CodProdutosPrecosTipos == grupo.CodProdutosPrecosTiposFiltro)
                                                .OrderByDescending(x => x.QuantidadeMinima)
                                                .OrderByDescending(x => x.ConsiderarRegraPorProduto)
                                            .ToList();

                if (!regrasOrdenadas.Any())
                {
                    continue;
                }

                foreach (var regra in regrasOrdenadas)
                {
                    decimal qtdItens = 0;
                    // A per-product rule counts only this entry's product within the key; any
                    // other rule counts every product in the key. Example: with entries A=2 and
                    // B=3 in one group and a minimum of 4, A alone fails a per-product rule, while
                    // the group total of 5 passes.
                    if (regra.ConsiderarRegraPorProduto)
                    {
                        qtdItens = itensAjusteQuantidade
                                        .Where(x => x.CodProdutosGruposFiltro == grupo.CodProdutosGruposFiltro &&
                                                    x.CodProdutos == grupo.CodProdutos &&
                                                    x.CodProdutosMarcasFiltro == grupo.CodProdutosMarcasFiltro &&
                                                    x.CodProdutosPrecosTiposFiltro == grupo.CodProdutosPrecosTiposFiltro)
                                        .Sum(x => x.Quantidade);
                                        
                    }
                    else
                    {
                        qtdItens = itensAjusteQuantidade
                                        .Where(x => x.CodProdutosGruposFiltro == grupo.CodProdutosGruposFiltro &&
                                                    x.CodProdutosMarcasFiltro == grupo.CodProdutosMarcasFiltro &&
                                                    x.CodProdutosPrecosTiposFiltro == grupo.CodProdutosPrecosTiposFiltro)
                                        .Sum(x => x.Quantidade);                        
                    }

                    // The first rule reached wins and the loop stops. Its rows go to the items
                    // matching this entry's product, group, brand and price table.
                    if (regra.QuantidadeMinima <= qtdItens)
                    {
                        var itensRetorno = itens.Where(x =>  x.CodProdutos == grupo.CodProdutos &&
                                                         x.CodProdutosGrupos == grupo.CodProdutosGrupos &&
                                                         x.CodProdutosMarcas == grupo.CodProdutosMarcas &&                                                         
                                                         x.CodProdutosPrecosTipos == grupo.CodProdutosPrecosTipos
                                                        ).ToList();

                        var chaves = itens.Select(x => x.ChaveRegistro).ToList();
                        regrasRetorno.AddRange(AdicionaItemRetorno(regra, dataVencimentoPrazoMaximo, validarQuantidadeItens, qtdItens, grupo.CodProdutos, grupo.DescricaoProduto, itensRetorno, chaves));
                        break;
                    }
                }
            }            
            return regrasRetorno;
        }

        /// <summary>
        /// Verifica se deve ser adicionada a regra de promoção no item da venda
        /// </summary>
        List<RegrasRetorno> AdicionaItemRetorno(Entidades.Regras regra, DateTime dataVencimentoPrazoMaximo, Enumerados.ValidarQuantidadeItens validarQuantidadeItens, decimal quantidadeVenda, int codProdutos, string descricaoProduto, List<Entidades.Itens> itensRetorno, List<int> codItensvenda)
        {
            // The code and discounts start from the rule and are cleared below if its promotional
            // balance is too small.
            List<Entidades.RegrasRetorno> regrasRetorno = new List<Entidades.RegrasRetorno>();

            string msgItemSemSaldo = string.Empty;
            int? codRegrasPromocoesItemSemSaldo = null;
            int codRegra = regra.Cod;
            decimal? percentualDescontoUnitario = regra.PercentualDescontoUnitario;
            decimal? valorDescontoUnitario = regra.ValorDescontoUnitario;

            BuscaQuantidadeVendidaEventArgs e = new BuscaQuantidadeVendidaEventArgs(codRegra, codItensvenda);
            // The balance check runs only when the mode doesn't skip it and the rule caps its
            // promotional quantity.
            if (validarQuantidadeItens != Enumerados.ValidarQuantidadeItens.NaoValidarQuantidadeItensPromocao && regra.QuantidadeItensPromocionais > 0)
            {
                BuscaQuantidadeVendida?.Invoke(this, e);
                // saldo is the cap minus what the handler reports as already sold. Example: a cap
                // of 10 with 8 sold gives saldo 2, so selling 5 leaves the items without promotion
                // and the message reports 2. With 12 sold, the message shows 0 rather than -2.
                int saldo = regra.QuantidadeItensPromocionais.GetValueOrDefault() - e.QuantidadeVendida;
                if (saldo < quantidadeVenda)
                {
                    // The message is built only when none of these items already holds this rule
                    // as its out-of-balance rule, so it isn't repeated for the same items.
                    if (itensRetorno.Where(x => x.CodRegrasPromocoesItemSemSaldo == codRegra).Count() == 0)
                    {
                        msgItemSemSaldo = string.Format("Produto: [{0} - {1}], quantidade adicionada na venda é maior que o saldo disponível na regra de promoção [{2}]. Saldo da regra: {3}.",
                            codProdutos, descricaoProduto, codRegra, saldo < 0 ? 0 : saldo);
                    }
                    // The rule code moves to CodRegrasPromocoesItemSemSaldo, and the rows get
                    // codRegra 0 with null discounts, which also skips ValidaRegra below.
                    codRegrasPromocoesItemSemSaldo = codRegra;
                    codRegra = 0;
                    percentualDescontoUnitario = null;
                    valorDescontoUnitario = null;
                }
            }
            // ValidaRegra throws on a broken rule, so no rows are returned for it.
            if (codRegra > 0)
                ValidaRegra(regra, dataVencimentoPrazoMaximo);

            foreach (var item in itensRetorno)
            {
                regrasRetorno.Add(new Entidades.RegrasRetorno
                {
                    ChaveRegistro = item.ChaveRegistro,
                    CodProdutos = item.CodProdutos,
                    DescricaoProduto = descricaoProduto,
                    Quantidade = item.Quantidade,
                    CodRegrasPromocoes = codRegra,
                    PercentualDescontoRegraPromocao = percentualDescontoUnitario,
                    ValorDescontoUnitarioRegraPromocao = valorDescontoUnitario,
                    MensagemItemSemSaldo = msgItemSemSaldo,
                    CodRegrasPromocoesItemSemSaldo = codRegrasPromocoesItemSemSaldo,
                    ValorUnitario = item.ValorUnitario,
                    PercentualDesconto = item.PercentualDesconto,
                    ValorDescontoUnitario = item.ValorDescontoUnitario,
                    ValorAcrescimoUnitario = item.ValorAcrescimoUnitario
                });
                // Only the first row gets the message; the others get an empty string.
                msgItemSemSaldo = string.Empty;
            }
            return regrasRetorno;
        }

        /// <summary>
        /// Valida o prazo máximo das regras de promoção já aplicadas aos itens
        /// </summary>
        void ValidarPrazoMaximo(List<Itens> itens, List<Regras> regras, DateTime prazoMaximo)
        {
            // Items whose rule code is 0 or less are ignored.
            List<Itens> itensComRegra = itens.Where(x => x.CodRegrasPromocoes > 0).ToList();

            List<Itens> itensSemRegra = new List<Itens>();
            string mensagem = string.Empty;
            foreach (Itens item in itensComRegra)
            {
                // regras holds only valid rules, so an item whose code isn't found is collected
                // for the message. A found rule that fails ValidaRegra throws at once, before any
                // unknown codes are reported.
                Regras regra = regras.Where(x => x.Cod == item.CodRegrasPromocoes).FirstOrDefault();
                if (regra != null)
                    ValidaRegra(regra, prazoMaximo);
                else
                    itensSemRegra.Add(item);
            }

            if (itensSemRegra.Count > 0)
            {
                // Each missing rule code gets one message line listing the products of the items
                // that carry it, and the whole text is thrown as a single Exception.
                var grupos = (from x in itensSemRegra
                              group x by x.CodRegrasPromocoes into gr
                              select new { CodRegrasPromocoes = gr.Key, CodProdutos = gr.Select(y => y.CodProdutos).ToList() })
                         .Where(x => x.CodRegrasPromocoes > 0).ToList();
                if (grupos?.Count > 0)
                {
                    mensagem = "Não foi possível calcular o desconto pois há uma ou mais regras de promoção inativas ou fora do período de validade." + Environment.NewLine;
                    foreach (var grupo in grupos)
                    {
                        mensagem += string.Format("Regra de Promoção [{0}], Produtos [{1}]", grupo.CodRegrasPromocoes, string.Join(", ", grupo.CodProdutos)) + Environment.NewLine;
                    }
                    throw new Exception(mensagem);
                }
            }
        }

        /// <summary>
        /// Obter regras válidas
        /// </summary>
        List<Regras> RetornaRegrasValidas(List<Regras> regras)
        {
            // Both ends of the period are inclusive and compared by date only against the local
            // current date. Inactive rules are always dropped.
            var result = from c in regras where c.Ativo && (DateTime.Now.Date >= c.DataInicial.Date && DateTime.Now.Date <= c.DataFinal.Date) select c;
            regras = result.ToList();
            return regras;
        }

        /// <summary>
        /// Valida as regras
        /// </summary>
        void ValidaRegra(Regras regra, DateTime dataVencimentoPrazoMaximo)
        {
            // A rule may carry a percentage discount or a fixed unit discount, but not both at
            // once.
            if (regra.PercentualDescontoUnitario > 0 && regra.ValorDescontoUnitario > 0)
                throw new Exception("Não foi possivel calcular o desconto para a regra de promoção " + regra.Cod + ", pois a mesma possui percentual de desconto e valor de desconto ao mesmo tempo.");
            // A negative PrazoMaximo, or a due date of DateTime.MinValue as in the fallback call,
            // turns the term check off.
            if (regra.PrazoMaximo >= 0 && dataVencimentoPrazoMaximo > DateTime.MinValue)
            {
                // diasCalculados is the day count that ConversorHelper.DateDiff gives from today
                // to the due date. With PrazoMaximo 30 and a count of 45, the sale is rejected.
                int diasCalculados = ConversorHelper.DateDiff(Enumerados.DateInterval.Day, DateTime.Now.Date, dataVencimentoPrazoMaximo.Date);
                if (regra.PrazoMaximo < diasCalculados)
                    throw new Exception("Venda possuí parcela com prazo maior que o prazo máximo da regra de promoção, prazo máximo: [" + regra.PrazoMaximo + "] dias.");
            }
        }
		
		/// <summary>
		/// A new CombinacoesRegrasProdutos is created on each call. The order of its list decides
		/// which combination claims a product first in RetornaRegrasPorProduto.
		/// </summary>
		List<MV_RegrasCombinacoesProdutos> CarregaCombinacoesProdutos(List<Regras> regras)
		{
			return new CombinacoesRegrasProdutos().RetornaRegrasCombinacoesProduto(regras);
		}
		     
        /// <summary>
        /// A new CombinacoesRegrasGrupos is created on each call. The order of its list decides
        /// which combination claims a product first in RetornaRegrasPorGrupoProdutos.
        /// </summary>
        List<MV_RegrasCombinacoesGrupos> CarregaCombinacoesGrupos(List<Regras> regras)
		{
			return new CombinacoesRegrasGrupos().RetornaRegrasCombinacoesGrupos(regras);
		}
    }
}
