// The loaders of the outgoing-notes report for Mato Grosso do Sul that CarregarDados calls. An item's
// base type follows its ICMS tax situation (CST 00 full base, CST 20 reduced base, any other without
// ICMS); a note whose nature has the NF-e purpose 4 is a return.
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFiscalSaidasMS.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFiscalSaidasMS
{
    public partial class RelatorioFiscalSaidasMS
    {
        /// <summary>
        /// The items of the company's normal notes issued in the period whose nature is marked to be
        /// listed in this report, of the chosen product when one is given, with their credits set by
        /// AjustaValoresCredito.
        /// </summary>
        void CarregarDadosMovimento()
        {
            var query = from it in db.TAB_NotasItens
                        join nt in db.TAB_Notas on it.CodNotas equals nt.Cod
                        join nat in db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat.Cod
                        join cli in db.TAB_Clientes on nt.CodClientes equals cli.Cod
                        join prod in db.TAB_Produtos on it.CodProdutos equals prod.Cod
                        where nt.CodEmpresas == filtros.CodEmpresas
                              && nt.DataEmissao >= filtros.DataInicial
                              && nt.DataEmissao <= filtros.DataFinal
                              && nt.Situacao == "N"
                              && nat.ListarRelatorioFiscalSaidasMS == true
                        select new { it, nt, nat, cli, prod };

            if (filtros.CodProdutos > 0)
                query = query.Where(x => x.it.CodProdutos == filtros.CodProdutos);

            List<MV_Movimento> movimento = query
                .Select(x => new MV_Movimento
                {
                    CodEmpresas = x.nt.CodEmpresas,
                    NumeroNota = x.nt.NumeroNota,
                    Data = x.nt.DataEmissao,
                    CFOP = x.it.CFOP,
                    CodClientes = x.cli.Cod,
                    Cliente = x.cli.Descricao,
                    Documento = x.cli.TipoPessoa == true ? x.cli.CNPJ : x.cli.CPF,
                    Estado = db.TAB_Cidades.Where(c => c.Cod == x.cli.CodCidades).Select(c => c.Estado).FirstOrDefault(),
                    CodProdutos = x.prod.Cod,
                    Produto = x.prod.Descricao,
                    Quantidade = x.it.QuantidadeLiquida,
                    ValorUnitario = x.it.ValorUnitario ?? 0,
                    ValorTotal = x.it.ValorTotal ?? 0,
                    ValorFUNDERSUL = x.it.ValorFUNDERSUL ?? 0,
                    ValorFUNDEMS = x.it.ValorFUNDEMS ?? 0,
                    ValorBaseICMS = x.it.ValorBase ?? 0,
                    ValorICMS = x.it.ValorICM ?? 0,
                    TipoBaseCalculo = x.it.SituacaoTributaria.EndsWith("00") ? TipoBaseCalculo.BaseCheia
                                    : x.it.SituacaoTributaria.EndsWith("20") ? TipoBaseCalculo.BaseResuzida
                                    : TipoBaseCalculo.SemICMS,
                    ListarRelatorioFiscalSaidasMS = true,
                    Situacao = x.nt.Situacao,
                    Devolucao = x.nat.FinalidadeNFe == 4
                })
                .ToList()
                .OrderBy(x => x.Data)
                .ThenBy(x => x.NumeroNota)
                .ToList();

            AjustaValoresCredito(ref movimento);

            listMovimento = movimento;
        }

        /// <summary>
        /// The company's titles issued in the period on an account marked for the PDAGRO credit, with
        /// their client and the client's document.
        /// </summary>
        void CarregarDadosPDAGRO()
        {
            listResumoPDAGRO = (from tit in db.TAB_FinanceiroTitulos
                                join pc in db.TAB_ContabilidadePlanoContas on tit.CodPlanoContas equals (int?)pc.Cod
                                join cli in db.TAB_Clientes on tit.CodClientes equals (int?)cli.Cod
                                where tit.CodEmpresas == filtros.CodEmpresas
                                      && tit.DataEmissao >= filtros.DataInicial
                                      && tit.DataEmissao <= filtros.DataFinal
                                      && pc.IncluirCalculoPDAGROMS == true
                                orderby tit.DataEmissao
                                select new MV_PDAGRO
                                {
                                    Documento = cli.TipoPessoa == true ? cli.CNPJ : cli.CPF,
                                    Data = tit.DataEmissao.Value,
                                    Cliente = cli.Descricao,
                                    CodClientes = cli.Cod,
                                    Valor = tit.Valor ?? 0
                                }).ToList();
        }
    }
}
