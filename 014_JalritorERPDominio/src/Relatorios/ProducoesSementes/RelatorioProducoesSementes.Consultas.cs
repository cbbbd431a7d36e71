/*
 * Builds the two queries of the seed production report. CarregarDados adds a Where for each filter
 * that is set (above zero, not empty, not MinValue), so an unset filter lets every row through.
 * RetornaDadosItens reads the items of one production, or of every production already held in
 * producoesSementes, so that collection must be filled before a call with 0. Both return
 * IQueryable built on db, so the SQL runs only when the caller enumerates the result.
 */
using System;
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.ProducoesSementes.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.ProducoesSementes
{
    public partial class RelatorioProducoesSementes
    {
        /// <summary>
        /// The seed productions that match the filters: the origin product, the producer, its
        /// status and, through their items, the lot product, the lot and a stage that still holds
        /// them; a period on the creation date, the harvest and the situation ("G" is every one).
        /// Each row carries the sum of its items' quantities and the analysis bulletin of its
        /// items' lots.
        /// </summary>
        private IQueryable<MV_ProducoesSementes> CarregarDados()
        {
            // The product is an inner join, so a production whose product is missing drops out;
            // the client and status are left joins, so Produtor and Status stay null when absent.
            var dados = from ps in db.TAB_ProducoesSementes
                        join prod in db.TAB_Produtos on ps.CodProdutos equals prod.Cod
                        from cli in db.TAB_Clientes.Where(x => x.Cod == ps.CodClientes).DefaultIfEmpty()
                        from st in db.TAB_ProducoesSementesStatus.Where(x => x.Cod == ps.CodProducoesSementesStatus).DefaultIfEmpty()
                        select new { ps, prod, cli, st };

            if (filtros.CodEmpresas > 0)
                dados = dados.Where(x => x.ps.CodEmpresas == filtros.CodEmpresas);
            if (filtros.CodProdutosOrigem > 0)
                dados = dados.Where(x => x.ps.CodProdutos == filtros.CodProdutosOrigem);
            if (filtros.CodProdutor > 0)
                dados = dados.Where(x => x.ps.CodClientes == filtros.CodProdutor);
            if (filtros.CodProducoesSementesStatus > 0)
                dados = dados.Where(x => x.ps.CodProducoesSementesStatus == filtros.CodProducoesSementesStatus);
            // A production passes when at least one of its items has this product.
            if (filtros.CodProdutosLote > 0)
                dados = dados.Where(x => db.TAB_ProducoesSementesItens.Any(it => it.CodProducoesSementes == x.ps.Cod && it.CodProdutos == filtros.CodProdutosLote));
            // This test is separate from the product test, so the product and the lot may match in
            // different items.
            if (!string.IsNullOrEmpty(filtros.Lote))
                dados = dados.Where(x => db.TAB_ProducoesSementesItens.Any(it => it.CodProducoesSementes == x.ps.Cod && it.Lote == filtros.Lote));
            // The stage row is tied to the production through its item, so any item at that stage
            // makes the production pass.
            if (filtros.CodProducoesSementesEtapas > 0)
                dados = dados.Where(x => db.TAB_ProducoesSementesItensEtapas.Any(et => et.CodProducoesSementesEtapas == filtros.CodProducoesSementesEtapas
                                        && et.TAB_ProducoesSementesItens.CodProducoesSementes == x.ps.Cod));
            if (!string.IsNullOrEmpty(filtros.Safra))
            {
                // The harvest text is converted before the query, so SQL compares the column with
                // a plain value.
                short safra = Evvavex.Util.ConversorHelper.Short(filtros.Safra);
                dados = dados.Where(x => x.ps.Safra == safra);
            }
            // An empty Situacao and "G" both leave the situation unfiltered.
            if (!string.IsNullOrEmpty(filtros.Situacao) && !filtros.Situacao.Equals("G"))
                dados = dados.Where(x => x.ps.Situacao == filtros.Situacao);
            if (filtros.DataInicial != DateTime.MinValue)
            {
                // Dropping the time keeps the whole first day: 10/03 15:00 becomes 10/03 00:00.
                DateTime dataInicial = filtros.DataInicial.Date;
                dados = dados.Where(x => x.ps.DataCriacao >= dataInicial);
            }
            if (filtros.DataFinal != DateTime.MinValue)
            {
                // The end is exclusive at the next midnight: DataFinal 10/03 14:00 gives
                // DataCriacao < 11/03 00:00, so every hour of 10/03 counts.
                DateTime dataFinal = filtros.DataFinal.Date.AddDays(1);
                dados = dados.Where(x => x.ps.DataCriacao < dataFinal);
            }

            // Produto joins code and description, e.g. 15 and "Soja" give "15 - Soja". The sum
            // over a production without items is null in SQL, hence the ?? 0. BoletimAnalise takes
            // the first non-null bulletin with no ordering, so with several lots which one comes
            // back is not fixed.
            return dados.OrderBy(x => x.ps.Cod).Select(x => new MV_ProducoesSementes
            {
                Cod = x.ps.Cod,
                CodProdutos = x.prod.Cod,
                Produto = x.prod.Cod + " - " + x.prod.Descricao,
                CodProdutor = x.ps.CodClientes ?? 0,
                Produtor = x.cli.Descricao,
                Quantidade = x.ps.Quantidade ?? 0,
                Safra = x.ps.Safra.ToString(),
                UnidadeVenda = x.prod.UnidadeVenda,
                BoletimAnalise = (from it in db.TAB_ProducoesSementesItens
                                  join lot in db.TAB_ProdutosLotesDetalhes on new { P = it.CodProdutos, L = it.Lote } equals new { P = lot.CodProdutos, L = lot.Lote }
                                  where it.CodProducoesSementes == x.ps.Cod && lot.BoletimAnalise != null
                                  select lot.BoletimAnalise).FirstOrDefault(),
                Status = x.st.Descricao,
                Situacao = x.ps.Situacao,
                DataCriacao = x.ps.DataCriacao ?? DateTime.MinValue,
                QuantidadeItens = db.TAB_ProducoesSementesItens.Where(it => it.CodProducoesSementes == x.ps.Cod).Sum(it => it.Quantidade) ?? 0
            });
        }

        /// <summary>
        /// The items (lots) of one production or, with 0, of the productions already loaded: the
        /// lot's product, its harvest (the production's), its package as the lot's details name it,
        /// the weight in kilograms (quantity times the lot's weight per package, none when the lot
        /// has no weight) and the number of the field inscription it came from.
        /// </summary>
        private IQueryable<MV_ProducoesSementesItens> RetornaDadosItens(int codProducoesSementes)
        {
            // QuantidadeKiloGrama is null when the lot has no details row or no weight; otherwise
            // 40 packages of 25 give 1000. The lot's details are matched on both product and lot.
            var itens = from it in db.TAB_ProducoesSementesItens
                        join ps in db.TAB_ProducoesSementes on it.CodProducoesSementes equals ps.Cod
                        from prod in db.TAB_Produtos.Where(x => x.Cod == it.CodProdutos).DefaultIfEmpty()
                        let lotes = db.TAB_ProdutosLotesDetalhes.Where(x => x.CodProdutos == it.CodProdutos && x.Lote == it.Lote)
                        select new MV_ProducoesSementesItens
                        {
                            CodProducoesSementesItens = it.Cod,
                            CodProducoesSementes = ps.Cod,
                            CodProdutos = it.CodProdutos ?? 0,
                            Produto = it.CodProdutos + " - " + prod.Descricao,
                            Lote = it.Lote,
                            Safra = ps.Safra.ToString(),
                            UnidadeVenda = prod.UnidadeVenda,
                            Quantidade = it.Quantidade ?? 0,
                            DescricaoEmbalagem = lotes.Join(db.TAB_Embalagens, l => l.CodEmbalagens, e => e.Cod, (l, e) => e.Descricao).FirstOrDefault(),
                            QuantidadeKiloGrama = it.Quantidade * lotes.Select(l => l.PesoPorEmbalagem).FirstOrDefault(),
                            NumeroCampo = db.TAB_ProducoesSementesItensInscricoesCampos.Where(ic => ic.CodProducoesSementesItens == it.Cod)
                                            .Select(ic => ic.CodInscricoesCampos.ToString()).FirstOrDefault()
                        };

            // A positive code narrows to one production and ignores producoesSementes.
            if (codProducoesSementes > 0)
                itens = itens.Where(x => x.CodProducoesSementes == codProducoesSementes);
            else
            {
                // The codes are read into memory here and sent as an IN list; an empty list yields
                // no items.
                var codsProducoesSementes = producoesSementes.Select(x => x.Cod).ToList();
                itens = itens.Where(x => codsProducoesSementes.Contains(x.CodProducoesSementes));
            }

            // Items come grouped by production and, within it, in key order.
            return itens.OrderBy(x => x.CodProducoesSementes).ThenBy(x => x.CodProducoesSementesItens);
        }
    }
}
