// The ledger rows the reprocessing reads (QueryMVEstoqueKardex), the note item an entry's cost is formed
// from (RetornaItemNota) and the recalculation of balances and costs row by row (AjustaKardex); written
// from their callers in EstoqueKardexReprocessar, the helpers there they are built on (RetornaEstoqueAnterior,
// RetornaEstoqueParaCustos, RetornaQuantidadeTotalProduto, RetornaMovimentoKardexProduto,
// AtualizaRegistroProcessado) and the cost breakdown MV_EstoqueKardex.FormacaoCusto shows.
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueKardexReprocessar
    {
        /// <summary>
        /// Every ledger row with its product, note and the note's nature: how the nature moves the
        /// row's stock type ("+" or "-", ControleTipoEstoque) and treats costs, whether the stock
        /// type keeps balances per client ("S"/"N"), and the row's date without time
        /// (DataReduzida). A row without a note has CodNotas 0.
        /// </summary>
        private IQueryable<MV_EstoqueKardex> QueryMVEstoqueKardex()
        {
            List<int> tiposControlaCliente = Enumerable.Range(1, 15).Where(t => db.ConfGeral != null && db.ConfGeral.TipoEstoqueControlaCliente(t)).ToList();

            return from k in db.TAB_Kardex
                   join prod in db.TAB_Produtos on k.CodProdutos equals prod.Cod
                   join nt0 in db.TAB_Notas on k.CodNotas equals (int?)nt0.Cod into nts
                   from nt in nts.DefaultIfEmpty()
                   join nat0 in db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat0.Cod into nats
                   from nat in nats.DefaultIfEmpty()
                   select new MV_EstoqueKardex
                   {
                       Cod = k.Cod,
                       TipoEstoque = k.TipoEstoque,
                       CodEmpresas = k.CodEmpresas,
                       CodClientes = k.CodClientes,
                       CodProdutosGrupos = prod.CodProdutosGrupos,
                       CodCategorias = prod.CodCategorias,
                       CodProdutos = k.CodProdutos,
                       CodNaturezaOperacao = (int?)nat.Cod,
                       NaturezaOperacao = nat.Descricao,
                       NaturezaBonificacao = nat.Bonificacao == true,
                       NaturezaOperacaoAtualizaCusto = nat.Custo,
                       NaturezaOperacaoDevolucaoNotaOrigem = nat.DevolucaoNotaOrigem,
                       NaturezaOperacaoGravarCustoReposicaoCustoMedio = nat.GravarCustoReposicaoCustoMedio,
                       NaturezaOperacaoNaoGravarCustosNF = nat.NaoGravarCustosNF,
                       NaturezaOperacaoConsiderarIcmsSTRetidoCusto = nat.ConsiderarIcmsSTRetidoCusto,
                       NaturezaOperacaoAtualizarCustosDevolucaoCompra = nat.AtualizarCustosDevolucaoCompra,
                       ControleTipoEstoque = (k.TipoEstoque == 1 ? nat.TipoEstoque1
                                            : k.TipoEstoque == 2 ? nat.TipoEstoque2
                                            : k.TipoEstoque == 3 ? nat.TipoEstoque3
                                            : k.TipoEstoque == 4 ? nat.TipoEstoque4
                                            : k.TipoEstoque == 5 ? nat.TipoEstoque5
                                            : k.TipoEstoque == 6 ? nat.TipoEstoque6
                                            : k.TipoEstoque == 7 ? nat.TipoEstoque7
                                            : k.TipoEstoque == 8 ? nat.TipoEstoque8
                                            : k.TipoEstoque == 9 ? nat.TipoEstoque9
                                            : k.TipoEstoque == 10 ? nat.TipoEstoque10
                                            : k.TipoEstoque == 11 ? nat.TipoEstoque11
                                            : k.TipoEstoque == 12 ? nat.TipoEstoque12
                                            : k.TipoEstoque == 13 ? nat.TipoEstoque13
                                            : k.TipoEstoque == 14 ? nat.TipoEstoque14
                                            : k.TipoEstoque == 15 ? nat.TipoEstoque15
                                            : "") ?? "",
                       CodNotas = k.CodNotas ?? 0,
                       CodNotasOrigem = db.TAB_NotasReferenciadas.Where(r => r.CodNotas == k.CodNotas).Max(r => r.CodNotaOrigem),
                       NumeroNota = k.NumeroNota ?? 0,
                       SituacaoNota = nt.Situacao,
                       QuantidadeNota = k.QuantidadeNota,
                       EstoqueOriginal = k.EstoqueAtual,
                       EstoqueAtual = k.EstoqueAtual,
                       Lote = k.Lote ?? "",
                       Custo = k.Custo,
                       CustoMedio = k.CustoMedio,
                       CustoBaseAVista = k.CustoBaseAVista,
                       Data = k.Data,
                       DataReduzida = DbFunctions.TruncateTime(k.Data),
                       Situacao = k.Situacao ?? "",
                       Motivo = k.Motivo ?? "",
                       CodPacking = k.CodPacking,
                       CodProducoesSementes = k.CodProducoesSementes,
                       CodProducao = k.CodProducao,
                       CodProducoes = k.CodProducoes,
                       CodProducoesCoprodutosSubprodutos = k.CodProducoesCoprodutosSubprodutos,
                       CodAgroAtividades = k.CodAgroAtividades,
                       DescarteProducaoSemente = k.DescarteProducaoSemente,
                       TipoEstoqueControlaCliente = tiposControlaCliente.Contains((int)(k.TipoEstoque ?? 1)) ? "S" : "N"
                   };
        }

        /// <summary>
        /// The item of the company's note for the product whose quantity is the row's (the first
        /// item of the product when none matches it), with its values and the freight and ICMS of
        /// the CT-e apportioned to it. Null when the note has no item of the product.
        /// </summary>
        private MV_ItensNotas RetornaItemNota(int codEmpresas, int codNotas, int codProdutos, decimal quantidadeNota)
        {
            var itens = (from it in db.TAB_NotasItens
                         join nt in db.TAB_Notas on it.CodNotas equals nt.Cod
                         join prod in db.TAB_Produtos on it.CodProdutos equals prod.Cod
                         where it.CodNotas == codNotas && nt.CodEmpresas == codEmpresas && it.CodProdutos == codProdutos
                         orderby it.Cod
                         select new
                         {
                             it.Cod,
                             Item = new MV_ItensNotas
                             {
                                 ST = it.SituacaoTributaria,
                                 QuantidadeLiquida = it.QuantidadeLiquida,
                                 ValorUnitario = it.ValorUnitario,
                                 ValorFrete = it.ValorFrete,
                                 ValorIPI = it.ValorIPI,
                                 ValorDespesasAcessorias = it.ValorDespesas,
                                 ValorSubstituicaoTributaria = it.ValorSubstituicaoTributaria,
                                 ValorFCPST = it.ValorFCPST,
                                 ValorGuiaST = it.ValorGuiaSTCompra,
                                 ValorGuiaFCPST = it.ValorGuiaFCPSTCompra,
                                 ValorDiferencialAliquota = it.ValorDiferencialAliquota,
                                 ValorDesconto = it.ValorDesconto,
                                 ValorAbatimento = it.ValorAbatimento,
                                 ValorICM = it.ValorICM,
                                 ValorPIS = it.ValorPIS,
                                 ValorCOFINS = it.ValorCOFINS,
                                 ValorCOFINSImportacao = it.ValorCofinsImportacaoCredito,
                                 ValorDescontoProcessoImportacao = it.ValorDescontoProcessoImportacao,
                                 ValorII = it.ValorII,
                                 OutrosValoresAdicionais = it.OutrosValoresAdicionaisCompra,
                                 ValorSeguro = it.ValorSeguro,
                                 ValorICMSSTRetidoCompra = it.ValorSubstituicaoTributariaRetidoCompra,
                                 NCM = prod.NCM
                             }
                         }).ToList();

            var item = itens.FirstOrDefault(x => x.Item.QuantidadeLiquida == quantidadeNota) ?? itens.FirstOrDefault();
            if (item == null)
                return null;

            var rateio = db.TAB_NotasItensRateioFreteCTe.Where(r => r.CodNotasItensReferenciada == item.Cod)
                           .Select(r => new { r.ValorFrete, r.ValorICMS }).ToList();
            item.Item.ValorFreteCTE = rateio.Sum(r => r.ValorFrete ?? 0);
            item.Item.ValorICMSCTE = rateio.Sum(r => r.ValorICMS ?? 0);
            item.Item.ST = string.IsNullOrEmpty(item.Item.ST) ? "000" : item.Item.ST;

            return item.Item;
        }

        /// <summary>
        /// Recalculates, in Cod order, each row's balance from the previous row of its company,
        /// stock type, product and lot (entries add, exits subtract, adjustments keep the counted
        /// balance), and its costs. An entry with a cost breakdown (AjustaKardexHistorico) costs
        /// its unit value plus freight, IPI, expenses, ST, FCP, guides, rate difference, import
        /// tax, other additions and insurance, less discounts, rebates and the deducted taxes;
        /// the average cost weighs it with the stock before the note (of all lots when the
        /// product's group keeps one cost for its lots). A purchase return that updates costs
        /// takes its value out of the stock at that cost instead. Other rows keep the previous
        /// row's costs. Example: 10 units at 5.00 and an entry of 30 at 7.00 give 40 units at an
        /// average of 6.50.
        /// </summary>
        private void AjustaKardex(ref List<MV_EstoqueKardex> kardex)
        {
            kardex = kardex.OrderBy(x => x.Cod).ToList();

            List<MV_ProdutoGrupo> gruposProduto = RetornaGrupoProdutos(kardex.Select(x => x.CodProdutos).Distinct().ToList());
            var movimentoProdutos = new Dictionary<int, List<MV_EstoqueKardex>>();

            foreach (var item in kardex)
            {
                List<MV_EstoqueKardex> kardexVirtual;
                if (!movimentoProdutos.TryGetValue(item.CodProdutos, out kardexVirtual))
                {
                    kardexVirtual = RetornaMovimentoKardexProduto(item.CodProdutos);
                    movimentoProdutos.Add(item.CodProdutos, kardexVirtual);
                }

                byte calculoCusto = gruposProduto.Where(x => x.CodProdutos == item.CodProdutos).Select(x => x.CalculoCusto).FirstOrDefault();

                MV_EstoqueKardex anterior = RetornaEstoqueAnterior(kardexVirtual, kardex, item.CodEmpresas, item.TipoEstoque, item.CodProdutos, item.Lote,
                                                                    item.Cod, item.DataReduzida, codKardexRegistrosDesconsiderar, calculoCusto);

                decimal quantidade = item.QuantidadeNota.GetValueOrDefault();
                decimal estoqueAnterior = anterior != null ? anterior.EstoqueAtual.GetValueOrDefault() : 0;

                if (item.Situacao.Equals("E"))
                    item.EstoqueAtual = estoqueAnterior + quantidade;
                else if (item.Situacao.Equals("S"))
                    item.EstoqueAtual = estoqueAnterior - quantidade;

                if (item.EstoqueKardexHistoricoCusto != null)
                {
                    MV_EstoqueKardexHistoricoCusto historico = item.EstoqueKardexHistoricoCusto;

                    decimal custo = historico.ValorUnitario + historico.ValorFrete + historico.ValorFreteCTE + historico.ValorIPI
                                  + historico.ValorDespesasAcessorias + historico.ValorSubstituicaoTributaria + historico.ValorFCPST
                                  + historico.ValorGuiaST + historico.ValorGuiaFCPST + historico.ValorDiferencialAliquota + historico.ValorII
                                  + historico.OutrosValoresAdicionais + historico.ValorSeguro + historico.ValorICMSSTRetidoCompra
                                  - historico.ValorDesconto - historico.ValorAbatimento - historico.ValorICM - historico.ValorICMSCTE
                                  - historico.ValorSubstituicaoTributariaDiminuirCusto - historico.ValorPIS - historico.ValorCOFINS
                                  - historico.ValorCOFINSImportacao - historico.ValorDescontoProcessoImportacao;

                    // The stock the entry is weighed with: before the whole note (all its rows of
                    // the product), across the lots when the group keeps one cost for them.
                    decimal estoqueBase, custoMedioBase, quantidadeNota;
                    if (!string.IsNullOrEmpty(item.Lote) && calculoCusto == 0)
                    {
                        MV_InventarioProduto estoqueCustos = RetornaEstoqueParaCustos(kardexVirtual, kardex, item.CodProdutos, item.DataReduzida, item.Cod,
                                                                                      codKardexRegistrosDesconsiderar, item.CodNotas.GetValueOrDefault());
                        estoqueBase = estoqueCustos != null ? estoqueCustos.EstoqueAtual : 0;
                        custoMedioBase = estoqueCustos != null ? estoqueCustos.CustoMedio : (anterior != null ? anterior.CustoMedio.GetValueOrDefault() : 0);
                        quantidadeNota = item.CodNotas.GetValueOrDefault() > 0 ? RetornaQuantidadeTotalProduto(item.Cod, item.CodProdutos, kardexVirtual) : quantidade;
                    }
                    else
                    {
                        estoqueBase = estoqueAnterior;
                        custoMedioBase = anterior != null ? anterior.CustoMedio.GetValueOrDefault() : 0;
                        quantidadeNota = quantidade;
                    }

                    decimal custoMedio;
                    if (item.Situacao.Equals("S") && item.NaturezaOperacaoAtualizarCustosDevolucaoCompra == true)
                    {
                        historico.ValorDevolvido = custo * quantidadeNota;
                        custoMedio = estoqueBase - quantidadeNota > 0
                            ? (estoqueBase * custoMedioBase - historico.ValorDevolvido) / (estoqueBase - quantidadeNota)
                            : custoMedioBase;
                        custo = anterior != null ? anterior.Custo.GetValueOrDefault() : custo;
                    }
                    else
                    {
                        custoMedio = estoqueBase > 0 && estoqueBase + quantidadeNota > 0
                            ? (estoqueBase * custoMedioBase + custo * quantidadeNota) / (estoqueBase + quantidadeNota)
                            : custo;
                    }

                    item.Custo = Math.Round(custo, 4);
                    item.CustoMedio = Math.Round(custoMedio, 4);

                    if (!produtosAtualizarPreco.Any(x => x.CodEmpresas == item.CodEmpresas && x.CodProdutos == item.CodProdutos))
                        produtosAtualizarPreco.Add(new MV_ProdutosAtualizar { CodEmpresas = item.CodEmpresas, CodProdutos = item.CodProdutos });
                }
                else if (anterior != null)
                {
                    item.Custo = anterior.Custo;
                    item.CustoMedio = anterior.CustoMedio;
                }

                item.Processado = true;
            }
        }
    }
}
