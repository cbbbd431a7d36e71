using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoFisicoFinanceiro
{
    public partial class ExtratoFisicoFinanceiroVendas
    {
        /// <summary>
        /// Deliveries of the period: the normal notes' lines under the company's contracts of the
        /// product (and harvests), other than the billing of a future delivery. Under a priced
        /// contract a line delivers (Entrega); under a contract without a price, to be fixed later,
        /// it delivers to fix (Fixar). Returns are marked, their quantity stays positive.
        /// </summary>
        private IQueryable<MV_Movimento> CarregarNotasContratosVendas()
        {
            return MovimentoNotas(false, _filtrosRelatorio.DataInicial, null, _filtrosRelatorio.DataFinal, _filtrosRelatorio.CodClientes);
        }

        /// <summary>
        /// Price fixings of the period: the billing (future-delivery sale) notes' lines under the
        /// contracts without a price, which fix the price of grain delivered to fix.
        /// </summary>
        private IQueryable<MV_Movimento> CarregarNotasContratosFixacao()
        {
            return MovimentoNotas(true, _filtrosRelatorio.DataInicial, null, _filtrosRelatorio.DataFinal, _filtrosRelatorio.CodClientes);
        }

        /// <summary>
        /// The note lines under the contracts, delivering (fixacao false) or fixing the price
        /// (true), dated from desde, before antes and up to ate, of the customers given (all with
        /// none). Members are set in the order CarregarContratos sets them, so the queries can be
        /// joined into one.
        /// </summary>
        private IQueryable<MV_Movimento> MovimentoNotas(bool fixacao, DateTime? desde, DateTime? antes, DateTime? ate, List<int> clientes)
        {
            var notas = from itn in _db.TAB_NotasItens
                        join nt in _db.TAB_Notas on itn.CodNotas equals nt.Cod
                        join nat in _db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat.Cod
                        join ctr in _db.TAB_ContratosGraos on itn.CodContratosGraos equals ctr.Cod
                        where nt.Situacao == "N" && ctr.CodEmpresas == _codEmpresas && ctr.CodProdutos == _codProdutos
                              && (_safra.Count > 0 ? _safra.Contains(ctr.Safra) : true)
                              && (fixacao ? nat.VendaEntregaFutura == true && (ctr.ValorUnitario ?? 0) == 0 : nat.VendaEntregaFutura != true)
                        select new { itn, nt, nat, ctr };
            if (desde.HasValue) notas = notas.Where(x => x.nt.DataEmissao >= desde.Value);
            if (antes.HasValue) notas = notas.Where(x => x.nt.DataEmissao < antes.Value);
            if (ate.HasValue) notas = notas.Where(x => x.nt.DataEmissao <= ate.Value);
            if (clientes?.Count > 0) notas = notas.Where(x => clientes.Contains(x.ctr.CodClientes ?? 0));

            return notas.Select(x => new MV_Movimento()
            {
                CodClientes = x.ctr.CodClientes ?? 0,
                Data = x.nt.DataEmissao,
                Documento = x.nt.NumeroNota.ToString(),
                DataVencimento = x.ctr.DataVencimento,
                Historico = x.nat.Descricao,
                TipoMovimento = "Nota",
                CodNaturezaOperacao = x.nt.CodNaturezaOperacao,
                Quantidade = x.itn.QuantidadeLiquida,
                Entrega = !fixacao && (x.ctr.ValorUnitario ?? 0) != 0,
                Fixar = !fixacao && (x.ctr.ValorUnitario ?? 0) == 0,
                Fixacao = fixacao,
                Devolucao = x.nat.DevolucaoNotaOrigem == true || x.nat.DevolucaoRemessaEntregaFutura == true || x.nat.DevolucaoCompraVendaEntregaFutura == true,
                ValorUnitario = (x.itn.ValorUnitario ?? 0) * this._pesoSaco,
                Safra = x.ctr.Safra,
                ValorTotal = x.itn.ValorTotal ?? 0,
                ValorFinanceiro = x.itn.ValorTotal ?? 0,
                Ordenacao = fixacao ? Ordenacao.NotaFixacao : (x.ctr.ValorUnitario ?? 0) == 0 ? Ordenacao.NotaContratoFixar : Ordenacao.NotaContratoEntrega,
            });
        }

        /// <summary>
        /// Payments received in the period on the titles of the contracts: a title of the contract
        /// itself or of a note with a line under it.
        /// </summary>
        private IQueryable<MV_Movimento> CarregarBaixaTitulos()
        {
            return MovimentoBaixas(_filtrosRelatorio.DataInicial, null, _filtrosRelatorio.DataFinal, _filtrosRelatorio.CodClientes);
        }

        private IQueryable<MV_Movimento> MovimentoBaixas(DateTime? desde, DateTime? antes, DateTime? ate, List<int> clientes)
        {
            var baixas = from pg in _db.TAB_FinanceiroTitulosPagamentos
                         join tit in _db.TAB_FinanceiroTitulos on pg.CodFinanceiroTitulos equals tit.Cod
                         let codContrato = tit.CodContratosGraos ?? _db.TAB_NotasItens.Where(i => i.CodNotas == tit.CodNotas && i.CodContratosGraos != null).Select(i => i.CodContratosGraos).FirstOrDefault()
                         join ctr in _db.TAB_ContratosGraos on codContrato equals ctr.Cod
                         where ctr.CodEmpresas == _codEmpresas && ctr.CodProdutos == _codProdutos && (_safra.Count > 0 ? _safra.Contains(ctr.Safra) : true)
                         select new { pg, tit, ctr };
            if (desde.HasValue) baixas = baixas.Where(x => x.pg.Data >= desde.Value);
            if (antes.HasValue) baixas = baixas.Where(x => x.pg.Data < antes.Value);
            if (ate.HasValue) baixas = baixas.Where(x => x.pg.Data <= ate.Value);
            if (clientes?.Count > 0) baixas = baixas.Where(x => clientes.Contains(x.ctr.CodClientes ?? 0));

            return baixas.Select(x => new MV_Movimento()
            {
                CodClientes = x.ctr.CodClientes ?? 0,
                Data = x.pg.Data,
                Documento = x.ctr.Numero,
                DataVencimento = x.tit.DataVencimento,
                Historico = "Recebimento",
                TipoMovimento = "BaixaTitulo",
                CodNaturezaOperacao = 0,
                Quantidade = 0,
                Entrega = false,
                Fixar = false,
                Fixacao = false,
                Devolucao = false,
                ValorUnitario = 0,
                Safra = x.ctr.Safra,
                ValorTotal = x.pg.Valor ?? 0,
                ValorFinanceiro = x.pg.Valor ?? 0,
                Ordenacao = Ordenacao.BaixaTitulo,
            });
        }

        /// <summary>
        /// Grain still to deliver at the start, per customer: the contracts before the period less
        /// what was delivered on them (to fix or not), returns given back.
        /// </summary>
        private List<MV_Movimento> CarregarSaldoAnteriorContratosEntregar(List<int> clientes)
        {
            DateTime inicio = _filtrosRelatorio.DataInicial.Value;
            var contratos = _db.TAB_ContratosGraos.Where(ctr => ctr.Data < inicio && ctr.CodEmpresas == _codEmpresas && ctr.CodProdutos == _codProdutos
                                                             && (_safra.Count > 0 ? _safra.Contains(ctr.Safra) : true) && clientes.Contains(ctr.CodClientes ?? 0))
                                                  .Select(ctr => new { CodClientes = ctr.CodClientes ?? 0, Quantidade = ctr.Quantidade ?? 0 }).ToList();
            var entregas = MovimentoNotas(false, null, inicio, null, clientes).ToList();

            return clientes.Select(cod => new MV_Movimento
            {
                CodClientes = cod,
                SaldoEntregar = contratos.Where(x => x.CodClientes == cod).Sum(x => x.Quantidade)
                                - entregas.Where(x => x.CodClientes == cod).Sum(x => x.Devolucao ? -x.Quantidade : x.Quantidade)
            }).ToList();
        }

        /// <summary>
        /// Grain delivered to fix and not yet fixed at the start, per customer: by contract, the
        /// deliveries to fix before the period less their returns and the fixings.
        /// </summary>
        private List<MV_Movimento> CarregarSaldoAnteriorContratosFixar(List<int> clientes)
        {
            DateTime inicio = _filtrosRelatorio.DataInicial.Value;
            var fixar = MovimentoNotas(false, null, inicio, null, clientes).Where(x => x.Fixar).ToList()
                        .Concat(MovimentoNotas(true, null, inicio, null, clientes).ToList());

            var porContrato = fixar.GroupBy(x => new { x.CodClientes, x.Documento, x.Safra }).Select(g => new SaldoAnteriorFixar
            {
                CodClientes = g.Key.CodClientes,
                QuantidadeFixar = g.Where(x => x.Fixar && !x.Devolucao).Sum(x => x.Quantidade),
                QuantidadeDevolucao = g.Where(x => x.Fixacao || x.Devolucao).Sum(x => x.Quantidade)
            }).ToList();

            return clientes.Select(cod => new MV_Movimento
            {
                CodClientes = cod,
                SaldoFixar = porContrato.Where(x => x.CodClientes == cod).Sum(x => (x.QuantidadeFixar ?? 0) - (x.QuantidadeDevolucao ?? 0))
            }).ToList();
        }

        /// <summary>
        /// What the customer owed at the start: the value of the deliveries and fixings before the
        /// period, returns taken off, less the payments received before it.
        /// </summary>
        private List<MV_Movimento> CarregarSaldoAnteriorFinanceiro(List<int> clientes)
        {
            DateTime inicio = _filtrosRelatorio.DataInicial.Value;
            var notas = MovimentoNotas(false, null, inicio, null, clientes).ToList().Concat(MovimentoNotas(true, null, inicio, null, clientes).ToList()).ToList();
            var baixas = MovimentoBaixas(null, inicio, null, clientes).ToList();

            return clientes.Select(cod => new MV_Movimento
            {
                CodClientes = cod,
                SaldoFinanceiro = notas.Where(x => x.CodClientes == cod).Sum(x => x.Devolucao ? -x.ValorFinanceiro : x.ValorFinanceiro)
                                  - baixas.Where(x => x.CodClientes == cod).Sum(x => x.ValorFinanceiro)
            }).ToList();
        }
    }
}
