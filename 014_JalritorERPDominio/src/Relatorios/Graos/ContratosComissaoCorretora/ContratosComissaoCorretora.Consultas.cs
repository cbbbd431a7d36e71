/*
 * Gathers grain-contract movements from three sources into one MV_Movimento shape: invoice lines
 * of sale contracts, invoice lines of purchase/CPR contracts, and CPR write-offs made by a billing
 * authorisation. Each source is filtered by the same MontaFiltros predicate, expanded so Entity
 * Framework can translate it. GeraContratos takes the loaded movements and loads the header of
 * each contract they touch. It names the contract's customer, broker and salesperson, then sums
 * the movements into delivered quantity, balance, value and commission. A movement's kind is told
 * by which contract code is set, the other being 0, and TipoAnalise picks whether the broker or
 * the salesperson drives grouping and commission terms.
 */
using System.Collections.Generic;
using System.Linq;
using LinqKit;
using Jalritor.ERP.Dominio.Relatorios.Graos.ContratosComissaoCorretora.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ContratosComissaoCorretora
{
    public partial class ContratosComissaoCorretora
    {
        /// <summary>
        /// Invoice lines of the grain sale contracts (TAB_NotasItens.CodContratosGraos), with the
        /// contract's broker, salesperson and commission terms and the product's sack weight.
        /// The note's operation type tells a return (DevolucaoNotaOrigem or a return of a future
        /// delivery) from a delivery, and a future-delivery sale (billing without the grain) from a
        /// real movement.
        /// </summary>
        private IQueryable<MV_Movimento> MovimentoContratosVenda()
        {
            // The filter is applied after the projection, so MontaFiltros works on MV_Movimento
            // fields. ComissaoNatureza codes the row as 2 for any of the three return flags, 3 for
            // a future-delivery sale and 1 otherwise.
            return (from itn in db.TAB_NotasItens
                    join nt in db.TAB_Notas on itn.CodNotas equals nt.Cod
                    join nat in db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat.Cod
                    join ctr in db.TAB_ContratosGraos on itn.CodContratosGraos equals ctr.Cod
                    join prod in db.TAB_Produtos on ctr.CodProdutos equals prod.Cod
                    let devolucao = nat.DevolucaoNotaOrigem == true || nat.DevolucaoRemessaEntregaFutura == true || nat.DevolucaoCompraVendaEntregaFutura == true
                    select new MV_Movimento
                    {
                        // CodContratosGraosCPR is 0 here, which GeraContratos uses to treat the
                        // row as a sale contract's. The int casts drop fractions: a net quantity
                        // of 1500.7 becomes 1500. Entrega and DevolucaoEntrega are opposite 0/1
                        // flags.
                        CodEmpresas = nt.CodEmpresas,
                        CodClientesCorretora = ctr.CodClientesCorretora ?? 0,
                        CodVendedores = ctr.CodVendedores ?? 0,
                        Data = nt.DataEmissao,
                        Quantidade = (int)itn.QuantidadeLiquida,
                        Valor = itn.ValorTotal ?? 0,
                        ValorICMS = itn.ValorICM ?? 0,
                        CodContratosGraos = ctr.Cod,
                        CodContratosGraosCPR = 0,
                        Situacao = nt.Situacao,
                        Entrega = devolucao ? 0 : 1,
                        DevolucaoEntrega = devolucao ? 1 : 0,
                        PesoSaco = (int)(prod.PesoSaco ?? 0),
                        TipoComissaoCorretora = ctr.TipoComissaoCorretora ?? 0,
                        ComissaoCorretora = ctr.ComissaoCorretora ?? 0,
                        TipoComissaoVendedor = ctr.TipoComissaoVendedor ?? 0,
                        ComissaoVendedor = ctr.ComissaoVendedor ?? 0,
                        ComissaoNatureza = devolucao ? 2 : (nat.VendaEntregaFutura == true ? 3 : 1)
                    })
                    .Where(MontaFiltros().Expand());
        }

        /// <summary>
        /// Deliveries of the purchase/CPR contracts written off by a billing authorisation
        /// (TAB_ContratosGraosCPRBaixas.CodAutorizacaoFaturamentoNew): each write-off is a real
        /// delivery of its quantity, valued at the contract's price per sack. A cancelled
        /// write-off is no longer a normal ("N") movement.
        /// </summary>
        private IQueryable<MV_Movimento> MovimentoContratosCompraAF()
        {
            // Only write-offs tied to a billing authorisation enter. They carry no invoice line,
            // so ICMS is 0 and ComissaoNatureza is 1 for every such row.
            return (from bx in db.TAB_ContratosGraosCPRBaixas
                    join cpr in db.TAB_ContratosGraosCPR on bx.CodContratosGraosCPR equals cpr.Cod
                    join prod in db.TAB_Produtos on cpr.CodProdutos equals prod.Cod
                    where bx.CodAutorizacaoFaturamentoNew != null
                    select new MV_Movimento
                    {
                        // With a sack weight, the quantity is turned into sacks and priced at
                        // ValorSaca: 6000 / 60 * 80 = 8000. With no sack weight (null or 0), the
                        // quantity itself is multiplied by ValorSaca. Situacao becomes "C" once
                        // the write-off has a cancellation date.
                        CodEmpresas = cpr.CodEmpresas ?? 0,
                        CodClientesCorretora = cpr.CodClientesCorretora ?? 0,
                        CodVendedores = cpr.CodVendedores ?? 0,
                        Data = bx.DataCriacao,
                        Quantidade = bx.Quantidade ?? 0,
                        Valor = (prod.PesoSaco ?? 0) > 0 ? (bx.Quantidade ?? 0) / prod.PesoSaco.Value * (cpr.ValorSaca ?? 0) : (bx.Quantidade ?? 0) * (cpr.ValorSaca ?? 0),
                        ValorICMS = 0,
                        CodContratosGraos = 0,
                        CodContratosGraosCPR = cpr.Cod,
                        Situacao = bx.DataCancelamento == null ? "N" : "C",
                        Entrega = 1,
                        DevolucaoEntrega = 0,
                        PesoSaco = (int)(prod.PesoSaco ?? 0),
                        TipoComissaoCorretora = cpr.TipoComissaoCorretora ?? 0,
                        ComissaoCorretora = cpr.ComissaoCorretora ?? 0,
                        TipoComissaoVendedor = cpr.TipoComissaoVendedor ?? 0,
                        ComissaoVendedor = cpr.ComissaoVendedor ?? 0,
                        ComissaoNatureza = 1
                    })
                    .Where(MontaFiltros().Expand());
        }

        /// <summary>
        /// Invoice lines of the purchase/CPR contracts (TAB_NotasItens.CodContratosGraosCPR), read
        /// like the sale contracts' lines; a future-delivery purchase is billing without the grain.
        /// </summary>
        private IQueryable<MV_Movimento> MovimentoContratosCompraNF()
        {
            // CodContratosGraos is 0 on these rows, so they count as purchase/CPR movements. Here
            // ComissaoNatureza 3 comes from the future-delivery purchase flag instead of the sale
            // flag.
            return (from itn in db.TAB_NotasItens
                    join nt in db.TAB_Notas on itn.CodNotas equals nt.Cod
                    join nat in db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat.Cod
                    join cpr in db.TAB_ContratosGraosCPR on itn.CodContratosGraosCPR equals cpr.Cod
                    join prod in db.TAB_Produtos on cpr.CodProdutos equals prod.Cod
                    let devolucao = nat.DevolucaoNotaOrigem == true || nat.DevolucaoRemessaEntregaFutura == true || nat.DevolucaoCompraVendaEntregaFutura == true
                    select new MV_Movimento
                    {
                        CodEmpresas = nt.CodEmpresas,
                        CodClientesCorretora = cpr.CodClientesCorretora ?? 0,
                        CodVendedores = cpr.CodVendedores ?? 0,
                        Data = nt.DataEmissao,
                        Quantidade = (int)itn.QuantidadeLiquida,
                        Valor = itn.ValorTotal ?? 0,
                        ValorICMS = itn.ValorICM ?? 0,
                        CodContratosGraos = 0,
                        CodContratosGraosCPR = cpr.Cod,
                        Situacao = nt.Situacao,
                        Entrega = devolucao ? 0 : 1,
                        DevolucaoEntrega = devolucao ? 1 : 0,
                        PesoSaco = (int)(prod.PesoSaco ?? 0),
                        TipoComissaoCorretora = cpr.TipoComissaoCorretora ?? 0,
                        ComissaoCorretora = cpr.ComissaoCorretora ?? 0,
                        TipoComissaoVendedor = cpr.TipoComissaoVendedor ?? 0,
                        ComissaoVendedor = cpr.ComissaoVendedor ?? 0,
                        ComissaoNatureza = devolucao ? 2 : (nat.CompraEntregaFutura == true ? 3 : 1)
                    })
                    .Where(MontaFiltros().Expand());
        }

        /// <summary>
        /// One row per contract that has movements: its header (customer, broker, salesperson,
        /// dates, contracted quantity and commission terms) with the delivered quantity net of
        /// returns, the balance still to deliver, the value and the commission of its movements.
        /// The broker or the salesperson is the grouping, by the report's analysis.
        /// </summary>
        private List<MV_Contratos> GeraContratos(List<MV_Movimento> movimentos)
        {
            // The report's analysis is set on every movement before the sums below read the
            // movements.
            movimentos.ForEach(x => x.tipoAnalise = filtros.TipoAnalise);

            // Only codes above 0 are kept, so each movement lands in exactly one of the two lists.
            // Distinct loads each contract header once; an empty list makes its query return no
            // contracts.
            var codVendas = movimentos.Where(x => x.CodContratosGraos > 0).Select(x => x.CodContratosGraos).Distinct().ToList();
            // A movement that is neither a sale nor a purchase/CPR one (both codes 0) belongs to
            // no contract and is left out of every total.
            var codCompras = movimentos.Where(x => x.CodContratosGraosCPR > 0).Select(x => x.CodContratosGraosCPR).Distinct().ToList();

            // A sale contract's origin number is its own Numero.
            var contratos = (from ctr in db.TAB_ContratosGraos
                             where codVendas.Contains(ctr.Cod)
                             select new MV_Contratos
                             {
                                 Codigo = ctr.Cod,
                                 NumeroContratoOrigem = ctr.Numero,
                                 TipoContrato = "V",
                                 CodClientes = ctr.CodClientes,
                                 CodClientesCorretora = ctr.CodClientesCorretora ?? 0,
                                 CodVendedores = ctr.CodVendedores ?? 0,
                                 Data = ctr.Data,
                                 Vencimento = ctr.DataVencimento,
                                 Quantidade = (int)(ctr.Quantidade ?? 0),
                                 TipoComissaoCorretora = ctr.TipoComissaoCorretora ?? 0,
                                 TipoComissaoVendedor = ctr.TipoComissaoVendedor ?? 0,
                                 ComissaoCorretora = ctr.ComissaoCorretora ?? 0,
                                 ComissaoVendedor = ctr.ComissaoVendedor ?? 0
                             }).ToList();

            // The CPR rows are loaded with ToList before projecting, so the null-conditional
            // ToString runs in memory rather than in the query.
            contratos.AddRange(db.TAB_ContratosGraosCPR.Where(cpr => codCompras.Contains(cpr.Cod)).ToList()
                                .Select(cpr => new MV_Contratos
                                {
                                    Codigo = cpr.Cod,
                                    TipoContrato = "C",
                                    CodClientes = cpr.CodClientes,
                                    CodClientesCorretora = cpr.CodClientesCorretora ?? 0,
                                    CodVendedores = cpr.CodVendedores ?? 0,
                                    Data = cpr.Data,
                                    Vencimento = cpr.DataVencimento,
                                    Quantidade = cpr.Quantidade ?? 0,
                                    TipoComissaoCorretora = cpr.TipoComissaoCorretora ?? 0,
                                    TipoComissaoVendedor = cpr.TipoComissaoVendedor ?? 0,
                                    ComissaoCorretora = cpr.ComissaoCorretora ?? 0,
                                    ComissaoVendedor = cpr.ComissaoVendedor ?? 0,
                                    // A purchase/CPR contract's origin is the CPR it came from.
                                    NumeroContratoOrigem = cpr.CodContratosGraosCPROrigem?.ToString()
                                }));

            // Customers, brokers and salespeople are all customer records.
            var codClientes = contratos.Select(x => x.CodClientes ?? 0)
                .Concat(contratos.Select(x => x.CodClientesCorretora))
                .Concat(contratos.Select(x => x.CodVendedores))
                .Distinct().ToList();
            // All names come from one query, so the loop below does no database round trips per
            // contract.
            var clientes = db.TAB_Clientes.Where(x => codClientes.Contains(x.Cod))
                .Select(x => new { x.Cod, x.Descricao }).ToList()
                .ToDictionary(x => x.Cod, x => x.Descricao);

            foreach (var contrato in contratos)
            {
                // Movements are matched on the key of the contract's own kind, so a sale and a
                // purchase contract that share a code number never mix.
                var movimentosContrato = movimentos.Where(x => contrato.TipoContrato == "V"
                    ? x.CodContratosGraos == contrato.Codigo
                    : x.CodContratosGraosCPR == contrato.Codigo).ToList();

                // TryGetValue leaves a name null when its code was 0 or has no customer record.
                contrato.Cliente = clientes.TryGetValue(contrato.CodClientes ?? 0, out var cliente) ? cliente : null;
                contrato.ClienteCorretora = clientes.TryGetValue(contrato.CodClientesCorretora, out var corretora) ? corretora : null;
                contrato.Vendedor = clientes.TryGetValue(contrato.CodVendedores, out var vendedor) ? vendedor : null;

                // Under the broker analysis, contracts are grouped by broker; under any other
                // analysis, by salesperson.
                if (filtros.TipoAnalise == TipoAnalise.Corretora)
                {
                    contrato.CodAgrupamento = contrato.CodClientesCorretora;
                    contrato.DescricaoAgrupamento = contrato.ClienteCorretora;
                }
                else
                {
                    contrato.CodAgrupamento = contrato.CodVendedores;
                    contrato.DescricaoAgrupamento = contrato.Vendedor;
                }

                // Example: a contract of 1000 with 700 delivered and 100 returned ends with 600
                // delivered and a balance of 400. A null delivered quantity counts as 0 in the
                // balance.
                contrato.QuantidadeEntregue = movimentosContrato.Sum(x => x.QuantidadeEntregue) - movimentosContrato.Sum(x => x.QuantidadeDevolvida);
                contrato.Saldo = contrato.Quantidade - (contrato.QuantidadeEntregue ?? 0);
                // Returns subtract from the contract's value as they do from its commission.
                contrato.Valor = movimentosContrato.Sum(x => x.QuantidadeDevolvida > 0 ? -x.ValorContrato : x.ValorContrato);
                // Commissions are summed as each movement reports them, so any sign for returns
                // comes from the movement itself.
                contrato.ValorComissao = movimentosContrato.Sum(x => x.ValorComissao);

                // The commission terms follow the same side as the grouping: the broker's under
                // the broker analysis, the salesperson's otherwise.
                byte tipoComissao = filtros.TipoAnalise == TipoAnalise.Corretora ? contrato.TipoComissaoCorretora : contrato.TipoComissaoVendedor;
                contrato.TipoComissaoContrato = RetornaTipoComissaoContrato(tipoComissao);
                // ComissaoContrato is the raw rate or amount from the contract; how it reads
                // depends on the type set on the line above.
                contrato.ComissaoContrato = filtros.TipoAnalise == TipoAnalise.Corretora ? contrato.ComissaoCorretora : contrato.ComissaoVendedor;
            }

            // Contracts are ordered by group description, then contract date, then code. A null
            // description sorts first under the default string comparer.
            return contratos.OrderBy(x => x.DescricaoAgrupamento).ThenBy(x => x.Data).ThenBy(x => x.Codigo).ToList();
        }
    }
}
