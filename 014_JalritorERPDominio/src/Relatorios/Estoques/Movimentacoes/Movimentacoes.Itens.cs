// The loaders of the stock movements report: the invoice items of the filter (one row per item, with
// its invoice, client, nature of operation, salesperson and product), the items' lots and grid cells,
// the invoices' payment forms and their cost centres.
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView;
using LinqKit;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    public partial class Movimentacoes
    {
        /// <summary>
        /// The invoice items narrowed by the report's filters (MontaFiltros: companies, clients,
        /// products, dates...), ordered by invoice and item.
        /// </summary>
        private IQueryable<MV_MovimentacoesItens> QueryMovimentacoesItens()
        {
            // Only the invoice is an inner join, so an item whose invoice row is missing never
            // appears. Every other table is left-joined through DefaultIfEmpty, so a missing
            // client, product or lookup row leaves that row's description fields null instead of
            // dropping the item. City hangs off the client and group, brand and category hang off
            // the product, so they are null whenever the client or product is.
            var itens = from it in _db.TAB_NotasItens
                        from n in _db.TAB_Notas.Where(x => x.Cod == it.CodNotas)
                        from cli in _db.TAB_Clientes.Where(x => x.Cod == n.CodClientes).DefaultIfEmpty()
                        from cid in _db.TAB_Cidades.Where(x => x.Cod == cli.CodCidades).DefaultIfEmpty()
                        from nat in _db.TAB_NaturezaOperacao.Where(x => x.Cod == n.CodNaturezaOperacao).DefaultIfEmpty()
                        from func in _db.TAB_Funcionarios.Where(x => x.Cod == n.CodVendedor).DefaultIfEmpty()
                        from mot in _db.TAB_Motivos.Where(x => x.Cod == n.CodMotivoCancelamento).DefaultIfEmpty()
                        from prod in _db.TAB_Produtos.Where(x => x.Cod == it.CodProdutos).DefaultIfEmpty()
                        from grup in _db.TAB_ProdutosGrupos.Where(x => x.Cod == prod.CodProdutosGrupos).DefaultIfEmpty()
                        from marca in _db.TAB_ProdutosMarcas.Where(x => x.Cod == prod.CodProdutosMarcas).DefaultIfEmpty()
                        from cat in _db.TAB_Categorias.Where(x => x.Cod == prod.CodCategorias).DefaultIfEmpty()
                        from tab in _db.TAB_ProdutosPrecosTipos.Where(x => x.Cod == it.CodProdutosPrecosTipos).DefaultIfEmpty()
                        select new MV_MovimentacoesItens
                        {
                            // Nullable codes fall back to 0 and nullable flags to false, and
                            // DataCriacao falls back to DataEmissao. The address appends the
                            // number only when it is non-empty: "Rua A" with "10" gives "Rua A,
                            // 10", and with "" or null gives "Rua A". ProdutoGradeLote starts as
                            // the bare description, and TemLoteGrade starts as false;
                            // AjustaItensComLoteGradeUnico and AjustaItensComLoteGrade fill them
                            // in after the lots are loaded.
                            CodNotas = n.Cod,
                            CodNotasItens = (int?)it.Cod,
                            CodEmpresas = n.CodEmpresas,
                            DataEmissao = n.DataEmissao,
                            DataCriacao = n.DataCriacao ?? n.DataEmissao,
                            NumeroNota = n.NumeroNota,
                            CodClientes = n.CodClientes,
                            Cliente = cli.Descricao,
                            TipoNota = n.Tipo ?? false,
                            MensagemNota = n.MensagemNota,
                            MotivoCancelamento = mot.Descricao,
                            CPFCNPJ = n.CNPJCPFCliente,
                            Cidade = cid.Descricao,
                            EnderecoCliente = cli.Endereco + (cli.EnderecoNumero != null && cli.EnderecoNumero != "" ? ", " + cli.EnderecoNumero : ""),
                            CodNaturezaOperacao = n.CodNaturezaOperacao,
                            NaturezaOperacao = nat.Descricao,
                            CodFuncionarios = n.CodVendedor ?? 0,
                            Funcionario = func.Descricao,
                            CodProdutos = it.CodProdutos,
                            CodProdutosKitPai = it.CodProdutosKitPai,
                            Referencia = prod.Referencia,
                            Produto = prod.Descricao,
                            ProdutoGradeLote = prod.Descricao,
                            UnidadeVenda = prod.UnidadeVenda,
                            PesoLiquido = prod.PesoLiquido,
                            PesoBruto = prod.PesoBruto,
                            NCM = prod.NCM,
                            ControlaLote = prod.ControlarLote == 1,
                            ControlaGrade = prod.ControlarGrade == 1,
                            QuantidadeLiquida = it.QuantidadeLiquida,
                            ValorTotal = it.ValorTotal ?? 0,
                            ValorContabil = it.ValorTotal ?? 0,
                            CodPlanoContas = nat.CodPlanoContas ?? 0,
                            CodClientesInscricoes = n.CodClientesInscricoes ?? 0,
                            Estado = cid.Estado,
                            CodCidades = cli.CodCidades ?? 0,
                            CodTipologia = cli.CodTipologia ?? 0,
                            CodClientesAtividades = cli.CodAtividades ?? 0,
                            CodCategorias = prod.CodCategorias ?? 0,
                            CodProdutosGrupos = prod.CodProdutosGrupos ?? 0,
                            Grupo = grup.Descricao,
                            CodProdutosMarcas = prod.CodProdutosMarcas ?? 0,
                            Marca = marca.Descricao,
                            Lote = it.Lote,
                            Grade = string.Empty,
                            CodCulturas = it.CodCulturas ?? 0,
                            CodFuncionariosAuxiliar = n.CodVendedorAuxiliar ?? 0,
                            Especie = n.Especie,
                            Serie = n.Serie,
                            CFOP = it.CFOP,
                            CST = it.SituacaoTributaria,
                            PisCofins = prod.PisCofins ?? 0,
                            Situacao = n.Situacao,
                            EmissaoPropria = n.EmissaoPropria,
                            TipoPessoa = cli.TipoPessoa ?? false,
                            Associado = cli.Associado ?? false,
                            CodTerminal = n.CodECF ?? 0,
                            SafraNota = n.Safra ?? 0,
                            SafraItem = it.Safra ?? 0,
                            CodTransportadores = n.CodTransportadores ?? 0,
                            CodClientesEnderecos = n.CodClientesEnderecos ?? 0,
                            ObservacoesNF = it.ObservacoesNF,
                            CodProdutosPrecosTipos = it.CodProdutosPrecosTipos ?? 0,
                            TabelaPreco = tab.Descricao,
                            TemLoteGrade = false,
                            CodClientesCanal = cli.CodClientesCanal ?? 0,
                            Categoria = cat.Descricao,
                            GrupoSimilaridade = prod.GrupoSimilaridade
                        };

            // AsExpandable lets LinqKit expand the MontaFiltros predicate into the query. The
            // query is only composed here and runs when the caller enumerates it. Ordering by
            // invoice and then item keeps each invoice's lines together.
            return itens.AsExpandable().Where(MontaFiltros()).OrderBy(x => x.CodNotas).ThenBy(x => x.CodNotasItens);
        }

        /// <summary>
        /// The lots of the loaded items. For a product kept by grid the lot holds the grid cell's
        /// code, shown by its grid, line and column. The lots also feed the grid summary, and,
        /// added up per product and lot, the product summary.
        /// </summary>
        private void CarregaMovimentacoesLotes()
        {
            // Rows without an item code are skipped. Distinct keeps the list that Contains sends
            // to the database to one entry per item.
            var codItens = listaMovimentacoesItens.Where(x => x.CodNotasItens.HasValue).Select(x => x.CodNotasItens.Value).Distinct().ToList();
            // Keyed by item code, and if two rows share a code, the first one wins. Every lot
            // loaded below belongs to one of these keys, so the dictionary lookups further down
            // always find their item.
            var itens = listaMovimentacoesItens.Where(x => x.CodNotasItens.HasValue).GroupBy(x => x.CodNotasItens.Value).ToDictionary(g => g.Key, g => g.First());

            // A single database query fetches the lots of all loaded items at once.
            var lotes = _db.TAB_NotasItensLote.Where(lt => codItens.Contains(lt.CodNotasItens)).ToList();

            // Only lots of grid-controlled items are read as grid cell codes. A lot "57" becomes
            // 57, while "A12", an empty lot or a non-positive value becomes 0 or less and is
            // dropped, so no lookup is made for it.
            var codGrades = lotes.Where(lt => itens[lt.CodNotasItens].ControlaGrade).Select(lt => ConversorGrade(lt.Lote)).Where(c => c > 0).Distinct().ToList();
            // Grid cells are left-joined to their grid, so a cell whose grid is missing still
            // loads, with a null TipoGrade.
            var grades = (from gt in _db.TAB_ProdutosGradeTipo
                          from g in _db.TAB_ProdutosGrade.Where(x => x.Cod == gt.CodProdutosGrade).DefaultIfEmpty()
                          where codGrades.Contains(gt.Cod)
                          select new { gt.Cod, gt.Linha, gt.Coluna, gt.OrdemLinha, gt.OrdemColuna, TipoGrade = g.Descricao }).ToList();

            // Each lot row becomes one report row, in the order the database returned them.
            listaMovimentacoesLotes = lotes.Select(lt =>
            {
                var item = itens[lt.CodNotasItens];
                // The grid cell is null when the item has no grid control or when the lot's code
                // matches no loaded cell. In that case the lot is shown as stored.
                var grade = item.ControlaGrade ? grades.FirstOrDefault(g => g.Cod == ConversorGrade(lt.Lote)) : null;
                // Line and column are joined by a space and trimmed. For example, "P" and "Azul"
                // give "P Azul", while "P" and "" give "P".
                string descricaoGrade = grade == null ? string.Empty : (grade.Linha + " " + grade.Coluna).Trim();
                // Lote shows the cell description for grid cells and the raw lot otherwise, while
                // GradeLote always keeps the stored value. A null product code becomes 0.
                return new MV_MovimentacoesLotes
                {
                    Lote = grade == null ? lt.Lote : descricaoGrade,
                    Grade = descricaoGrade,
                    TipoGrade = grade?.TipoGrade ?? string.Empty,
                    OrdemLinha = grade?.OrdemLinha,
                    OrdemColuna = grade?.OrdemColuna,
                    Linha = grade?.Linha ?? string.Empty,
                    Coluna = grade?.Coluna ?? string.Empty,
                    CodNotasItens = lt.CodNotasItens,
                    CodNotasItensLote = lt.Cod,
                    QuantidadeLiquida = lt.Quantidade,
                    GradeLote = lt.Lote,
                    CodProdutos = item.CodProdutos ?? 0
                };
            }).ToList();

            // ToList makes a new list holding the same row objects. Lots that
            // AjustaItensComLoteGradeUnico or AjustaProdutosComLoteGrade later remove from
            // listaMovimentacoesLotes therefore stay in the grid summary.
            listaMovimentacoesLotesResumoGrades = listaMovimentacoesLotes.ToList();

            // This runs before those removals, so every lot is counted. Rows sharing product and
            // the whole lot/grid key are merged across all invoices: two rows for product 7, lot
            // "L1", with quantities 3 and 2 give one row with 5.
            movimentacoesLotesResumoProdutos = listaMovimentacoesLotes
                .GroupBy(lt => new { lt.CodProdutos, lt.Lote, lt.Grade, lt.TipoGrade, lt.OrdemLinha, lt.OrdemColuna, lt.Linha, lt.Coluna, lt.GradeLote })
                .Select(g => new MV_MovimentacoesLotes
                {
                    CodProdutos = g.Key.CodProdutos,
                    Lote = g.Key.Lote,
                    Grade = g.Key.Grade,
                    TipoGrade = g.Key.TipoGrade,
                    OrdemLinha = g.Key.OrdemLinha,
                    OrdemColuna = g.Key.OrdemColuna,
                    Linha = g.Key.Linha,
                    Coluna = g.Key.Coluna,
                    GradeLote = g.Key.GradeLote,
                    QuantidadeLiquida = g.Sum(x => x.QuantidadeLiquida)
                }).ToList();
        }

        /// <summary>
        /// Turns a lot's text into a grid cell code. Null, empty, non-numeric or overflowing text
        /// gives 0, which the callers treat as no cell.
        /// </summary>
        private static int ConversorGrade(string lote)
        {
            int cod;
            return int.TryParse(lote, out cod) ? cod : 0;
        }

        /// <summary>
        /// The payment forms of the loaded invoices, with their bank and payment condition.
        /// </summary>
        private void CarregaFormasPagamentoNota()
        {
            // Distinct invoice codes of the loaded items, which limit the query below.
            var codNotas = listaMovimentacoesItens.Select(x => x.CodNotas).Distinct().ToList();
            // Bank and payment condition are left joins, so a form without them still loads, with
            // null descriptions. A null invoice code is compared as 0. Ordering by invoice and
            // date happens in the database. The anonymous projection is materialized first, and
            // the null defaults are applied in memory afterwards: a null Data becomes
            // DateTime.MinValue, and a null Tipo or Valor becomes 0.
            listaMovimentacoesFormasPagamento = (from fp in _db.TAB_NotasFormasPagamento
                                                 from banco in _db.TAB_Bancos.Where(x => x.Cod == fp.CodBancos).DefaultIfEmpty()
                                                 from cond in _db.TAB_Condicoes.Where(x => x.Cod == fp.CodCondicoesPagamentos).DefaultIfEmpty()
                                                 where codNotas.Contains(fp.CodNotas ?? 0)
                                                 orderby fp.CodNotas, fp.Data
                                                 select new
                                                 {
                                                     fp.Cod,
                                                     fp.CodNotas,
                                                     fp.Tipo,
                                                     Banco = banco.Descricao,
                                                     Condicao = cond.Descricao,
                                                     fp.Data,
                                                     fp.Valor
                                                 }).ToList()
                .Select(fp => new MV_MovimentacoesFormasPagamento
                {
                    Cod = fp.Cod,
                    CodNotas = fp.CodNotas ?? 0,
                    Tipo = fp.Tipo ?? 0,
                    Banco = fp.Banco,
                    DescricaoCodicaoPagamento = fp.Condicao,
                    Data = fp.Data ?? DateTime.MinValue,
                    Valor = fp.Valor ?? 0
                }).ToList();
        }

        /// <summary>
        /// The cost centres (and sub-centres) of the loaded invoices, each marked as incoming or
        /// outgoing by its invoice.
        /// </summary>
        private void CarregaCentrosCustoNota()
        {
            // TipoNota comes from the invoice itself, so every item of one invoice carries the
            // same value and taking the first item loses nothing. The dictionary's keys double as
            // the invoice filter.
            var tipoNotas = listaMovimentacoesItens.GroupBy(x => x.CodNotas).ToDictionary(g => g.Key, g => g.First().TipoNota);
            // Invoice codes sent to the database through Contains.
            var codNotas = tipoNotas.Keys.ToList();
            // Centre and sub-centre are left joins, so a link whose centre is missing keeps null
            // descriptions. Rows are kept only when CodNotas ?? 0 is among the keys, so the
            // tipoNotas lookup in the mapping below always finds its invoice. The anonymous rows
            // are materialized before that lookup, because the dictionary exists only in memory.
            resumoCentrosCustos = (from ncc in _db.TAB_NotasCentrosCusto
                                   from cc in _db.TAB_CentrosCusto.Where(x => x.Cod == ncc.CodCentrosCusto).DefaultIfEmpty()
                                   from scc in _db.TAB_SubCentrosCusto.Where(x => x.Cod == ncc.CodSubCentrosCusto).DefaultIfEmpty()
                                   where codNotas.Contains(ncc.CodNotas ?? 0)
                                   select new
                                   {
                                       // CodNotas and Valor stay nullable until the in-memory
                                       // mapping turns a null into 0.
                                       ncc.CodNotas,
                                       ncc.CodCentrosCusto,
                                       ncc.CodSubCentrosCusto,
                                       CentroCusto = cc.Descricao,
                                       SubCentroCusto = scc.Descricao,
                                       ncc.Valor
                                   }).ToList()
                .Select(ncc => new MV_ResumoCentrosCusto
                {
                    CodNotas = ncc.CodNotas ?? 0,
                    CodCentrosCusto = ncc.CodCentrosCusto,
                    CodSubCentrosCusto = ncc.CodSubCentrosCusto,
                    CentroCusto = ncc.CentroCusto,
                    SubCentroCusto = ncc.SubCentroCusto,
                    TipoNota = tipoNotas[ncc.CodNotas ?? 0],
                    Valor = ncc.Valor ?? 0
                }).ToList();
        }
    }
}
