// The notes the royalties report lists, which GerarRelatorio reads through CarregarDadosRelatorio.
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.Royalties.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.Royalties
{
    public partial class Royalties
    {
        /// <summary>
        /// Normal notes (Situacao "N") of the company with royalties, entries or exits as the
        /// filter's Tipo says (the nature's Tipo: false entry, true exit), in the period and of the
        /// clients chosen; the net value is the products' value less the royalties, and the
        /// quantity the items' net quantity.
        /// </summary>
        public IQueryable<MV_Royalties> CarregarDadosRelatorio(FiltrosRoyalties filtros)
        {
            bool saida = filtros.Tipo == TipoEntradaSaida.Saida;

            var query = from nt in _db.TAB_Notas
                        join nat in _db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat.Cod
                        join cli in _db.TAB_Clientes on nt.CodClientes equals cli.Cod
                        join emp in _db.TAB_Empresas on nt.CodEmpresas equals emp.Cod
                        where nt.CodEmpresas == filtros.CodEmpresas
                              && nt.Situacao == "N"
                              && (nt.ValorRoyalties ?? 0) > 0
                              && (nat.Tipo ?? false) == saida
                        select new { nt, nat, cli, emp };

            if (filtros.DataInicial != null)
                query = query.Where(x => x.nt.DataEmissao >= filtros.DataInicial);

            if (filtros.DataFinal != null)
                query = query.Where(x => x.nt.DataEmissao <= filtros.DataFinal);

            if (filtros.CodClientes != null && filtros.CodClientes.Count > 0)
                query = query.Where(x => filtros.CodClientes.Contains(x.nt.CodClientes));

            return query.Select(x => new MV_Royalties
            {
                Empresa = x.emp.Descricao,
                NumeroNota = x.nt.NumeroNota,
                NaturezaTipo = x.nat.Tipo ?? false,
                CodClientes = x.nt.CodClientes,
                Emitente = x.cli.Descricao,
                DataEmissao = x.nt.DataEmissao,
                ValorRoyalties = x.nt.ValorRoyalties ?? 0,
                ValorProdutos = x.nt.ValorTotalProduto ?? 0,
                ValorLiquido = (x.nt.ValorTotalProduto ?? 0) - (x.nt.ValorRoyalties ?? 0),
                Quantidade = _db.TAB_NotasItens.Where(it => it.CodNotas == x.nt.Cod).Sum(it => (decimal?)it.QuantidadeLiquida) ?? 0
            }).OrderBy(x => x.DataEmissao).ThenBy(x => x.NumeroNota);
        }
    }
}
