// The notes the REINF events read that the other parts of Reinf call for: the services the contributor
// provided (R-2020), its notes with their withholdings (the selection grid), and the cash entries that
// paid notes (R-4010/R-4020, filtered by MontaFiltrosNotasBancosCaixa).
using System.Collections.Generic;
using System.Linq;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public partial class Reinf
    {
        /// <summary>
        /// Exit notes (Tipo true) of the selected companies and notes, with their client as the
        /// service taker and the INSS withheld, in the shape RetornaNotasServicosTomados gives.
        /// </summary>
        private List<MV_NotasServicos> RetornaNotasServicosPrestados(Filtros filtros)
        {
            // Links each note item to its product to get the product's REINF service-type code.
            // Nothing runs here: the query is used as a correlated subquery inside the projection
            // below. The nullable casts make its key the same type as the (int?)nt.Cod it is
            // compared with.
            var queryItens = _db.TAB_NotasItens.Join(_db.TAB_Produtos, it => (int?)it.CodProdutos, prod => (int?)prod.Cod, (it, prod) => new
            {
                CodNotas = (int?)it.CodNotas,
                CodigoTipoServicoREINF = prod.CodigoTipoServicoEFDReinf
            });

            // The inner join drops exit notes whose client code has no matching client row.
            var query = from nt in _db.TAB_Notas
                        join cli in _db.TAB_Clientes on nt.CodClientes equals cli.Cod
                        where nt.Tipo == true
                        select new MV_NotasServicos
                        {
                            // The ?? 0 defaults make missing amounts read as zero. AliquotaINSS is
                            // 3.50 only when the client's flag equals 1, and 11.00 otherwise,
                            // including when the flag is null. CodigoTipoServicoEFDReinf takes the
                            // code of one item of the note, with no order set. It is 0 when the
                            // note has no items or the code is null.
                            CodNotas = nt.Cod,
                            CodEmpresas = nt.CodEmpresas,
                            Cliente = cli.Descricao,
                            CNPJ = cli.CNPJ,
                            Serie = nt.Serie,
                            NumeroNota = nt.NumeroNota,
                            DataEmissao = nt.DataEmissao,
                            ValorContabil = nt.ValorContabil ?? 0,
                            BaseCalculoINSS = nt.BaseCalculoINSS ?? 0,
                            ValorINSS = nt.ValorINSS ?? 0,
                            Tipo = nt.Tipo,
                            AliquotaINSS = (cli.ContribuinteContribuicaoPrevidenciaria == (int?)1 ? 3.50m : 11.00m),
                            CodigoTipoServicoEFDReinf = queryItens.Where(x => x.CodNotas == (int?)nt.Cod).Select(x => x.CodigoTipoServicoREINF).FirstOrDefault() ?? 0
                        };

            // Starting from an always-true predicate means empty lists add no restriction, so
            // every exit note is returned.
            var predicate = PredicateBuilder.True<MV_NotasServicos>();
            // CodEmpresas and CodigosNotas must not be null here, since Count is read directly.
            if (filtros.CodEmpresas.Count > 0)
                predicate = predicate.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));

            if (filtros.CodigosNotas.Count > 0)
                predicate = predicate.And(x => filtros.CodigosNotas.Contains(x.CodNotas));

            // AsExpandable lets LinqKit expand the combined predicate for Entity Framework. ToList
            // runs the query here, sorted by issue date, then by note number.
            return query.AsExpandable().Where(predicate).OrderBy(x => x.DataEmissao).ThenBy(x => x.NumeroNota).ToList();
        }

        /// <summary>
        /// Normal notes (Situacao "N") of the selected companies, period (issue date), clients and
        /// notes, with their client and withholdings.
        /// </summary>
        private IQueryable<MV_NotasServicos> MontaQueryNotas(Filtros filtros)
        {
            // Three inner joins drop notes with no matching client or nature row. There is no Tipo
            // condition, so both entry and exit notes pass.
            var query = from nt in _db.TAB_Notas
                        join cli in _db.TAB_Clientes on nt.CodClientes equals cli.Cod
                        join nat in _db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat.Cod
                        select new MV_NotasServicos
                        {
                            // CNPJCPF takes CNPJ when TipoPessoa is true, and CPF when it is false
                            // or null. TipoPessoa itself becomes false for a null flag.
                            CodNotas = nt.Cod,
                            CodClientes = nt.CodClientes,
                            CodEmpresas = nt.CodEmpresas,
                            Cliente = cli.Descricao,
                            CNPJ = cli.CNPJ,
                            CNPJCPF = cli.TipoPessoa == true ? cli.CNPJ : cli.CPF,
                            TipoPessoa = cli.TipoPessoa == true,
                            Serie = nt.Serie,
                            NumeroNota = nt.NumeroNota,
                            DataEmissao = nt.DataEmissao,
                            Situacao = nt.Situacao,
                            Tipo = nt.Tipo,
                            CodNaturezaOperacao = nt.CodNaturezaOperacao,
                            GerarRegistroR4010 = nat.GerarRegistroR4010,
                            ValorContabil = nt.ValorContabil ?? 0,
                            BaseCalculoINSS = nt.BaseCalculoINSS ?? 0,
                            ValorINSS = nt.ValorINSS ?? 0,
                            ValorBaseCSLL = nt.BaseCalculoCSLL ?? 0,
                            ValorCSLL = nt.ValorCSLL ?? 0,
                            ValorBaseIRRF = nt.BaseCalculoIRRF ?? 0,
                            ValorIRRF = nt.ValorIRF ?? 0,
                            ValorBasePIS = nt.BaseCalculoPISRetencao ?? 0,
                            ValorPIS = nt.ValorPISRetencao ?? 0,
                            ValorBaseCOFINS = nt.BaseCalculoCOFINSRetencao ?? 0,
                            ValorCOFINS = nt.ValorCOFINSRetencao ?? 0
                        };

            // An always-true start means each filter below only narrows the result when it is
            // given.
            var predicate = PredicateBuilder.True<MV_NotasServicos>();
            if (filtros.CodEmpresas.Count > 0)
                predicate = predicate.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));

            // Both date bounds are inclusive, and either may be left null to leave that side open.
            if (filtros.DataInicial != null)
                predicate = predicate.And(x => x.DataEmissao >= filtros.DataInicial);

            if (filtros.DataFinal != null)
                predicate = predicate.And(x => x.DataEmissao <= filtros.DataFinal);

            // Unlike CodEmpresas, these two lists are checked for null, so a null list simply
            // applies no filter.
            if (filtros.CodigosClientes != null && filtros.CodigosClientes.Count > 0)
                predicate = predicate.And(x => filtros.CodigosClientes.Contains(x.CodClientes));

            if (filtros.CodigosNotas != null && filtros.CodigosNotas.Count > 0)
                predicate = predicate.And(x => filtros.CodigosNotas.Contains(x.CodNotas));

            // The Situacao "N" condition is always added, whatever other filters are set.
            predicate = predicate.And(x => x.Situacao.Equals("N"));

            // The query is returned unexecuted, so callers can add ordering, grouping or further
            // conditions before it reaches the database.
            return query.AsExpandable().Where(predicate);
        }

        /// <summary>
        /// One row per cash entry that paid a note: the note's client (the beneficiary), its
        /// withholdings, the nature's R-4010 flag, and the payment's date and value. ValorLiquido is
        /// the note's value less its withholdings, the amount its titles settle, so the *Pgto values
        /// take the paid share of each withholding.
        /// </summary>
        private IQueryable<MV_NotasServicos> MontaQueryNotasBancosCaixa(Filtros filtros)
        {
            // Item projection with a nullable note key, used as a correlated subquery.
            // CodigoNaturezaRendimento comes from one item of the note, and is null when the note
            // has no items.
            var queryItens = _db.TAB_NotasItens.Select(it => new { CodNotas = (int?)it.CodNotas, it.CodigoNaturezaRendimento });

            // Rows start from cash entries, so a note paid by several entries yields several rows,
            // each repeating the note's full withholdings. Entries with no note, and notes with no
            // client or nature, are dropped by the inner joins.
            var query = from bc in _db.TAB_FinanceiroBancosCaixa
                        join nt in _db.TAB_Notas on bc.CodNotas equals nt.Cod
                        join cli in _db.TAB_Clientes on nt.CodClientes equals cli.Cod
                        join nat in _db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat.Cod
                        select new MV_NotasServicos
                        {
                            // Cod and CodFinanceiroBancosCaixa both hold the cash entry key, so
                            // each row stands for one payment. ValorLiquido example: ValorContabil
                            // 1000, IRF 15, CSLL 10, PIS 6.50, COFINS 30 and INSS 110 give 1000 -
                            // 15 - 10 - 6.50 - 30 - 110 = 828.50.
                            Cod = bc.Cod,
                            CodFinanceiroBancosCaixa = bc.Cod,
                            DataPagamento = bc.Data,
                            ValorPagamentoFinanceiro = bc.Valor,
                            ValorAdicionalBaixaTitulos = bc.ValorAdicionalBaixaTitulos ?? 0,
                            CodNotas = nt.Cod,
                            CodClientes = nt.CodClientes,
                            CodEmpresas = nt.CodEmpresas,
                            Cliente = cli.Descricao,
                            CNPJ = cli.CNPJ,
                            CNPJCPF = cli.TipoPessoa == true ? cli.CNPJ : cli.CPF,
                            TipoPessoa = cli.TipoPessoa == true,
                            Serie = nt.Serie,
                            NumeroNota = nt.NumeroNota,
                            DataEmissao = nt.DataEmissao,
                            Situacao = nt.Situacao,
                            Tipo = nt.Tipo,
                            CodNaturezaOperacao = nt.CodNaturezaOperacao,
                            GerarRegistroR4010 = nat.GerarRegistroR4010,
                            CodigoNaturezaRendimento = queryItens.Where(x => x.CodNotas == (int?)nt.Cod).Select(x => x.CodigoNaturezaRendimento).FirstOrDefault(),
                            ValorContabil = nt.ValorContabil ?? 0,
                            ValorLiquido = (nt.ValorContabil ?? 0) - (nt.ValorIRF ?? 0) - (nt.ValorCSLL ?? 0) - (nt.ValorPISRetencao ?? 0) - (nt.ValorCOFINSRetencao ?? 0) - (nt.ValorINSS ?? 0),
                            BaseCalculoINSS = nt.BaseCalculoINSS ?? 0,
                            ValorINSS = nt.ValorINSS ?? 0,
                            ValorBaseCSLL = nt.BaseCalculoCSLL ?? 0,
                            ValorCSLL = nt.ValorCSLL ?? 0,
                            ValorBaseIRRF = nt.BaseCalculoIRRF ?? 0,
                            ValorIRRF = nt.ValorIRF ?? 0,
                            ValorBasePIS = nt.BaseCalculoPISRetencao ?? 0,
                            ValorPIS = nt.ValorPISRetencao ?? 0,
                            ValorBaseCOFINS = nt.BaseCalculoCOFINSRetencao ?? 0,
                            ValorCOFINS = nt.ValorCOFINSRetencao ?? 0
                        };

            // The predicate from MontaFiltrosNotasBancosCaixa is applied after AsExpandable so
            // LinqKit can expand it. The query is still not run here.
            return query.AsExpandable().Where(MontaFiltrosNotasBancosCaixa(filtros));
        }
    }
}
