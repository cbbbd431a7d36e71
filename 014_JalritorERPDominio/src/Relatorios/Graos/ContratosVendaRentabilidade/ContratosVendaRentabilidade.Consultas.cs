/*
 * Lists the sale contracts that pass the report's filters, then the purchase/CPR contracts they
 * reference. The purchase query reads the sale contract codes from listaContratosVenda, so that
 * list must be loaded before QueryContratosCompraCPR runs. Each purchase row carries the code of
 * its sale contract, which is how the two results are matched.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Relatorios.Graos.ContratosVendaRentabilidade.ModelView;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ContratosVendaRentabilidade
{
    public partial class ContratosVendaRentabilidade
    {
        /// <summary>
        /// The grain sale contracts with their customer, product sack weight and the form's flag
        /// of referencing purchase/CPR contracts, narrowed by the report's filters.
        /// </summary>
        private IQueryable<MV_ContratosVenda> QueryContratosVenda()
        {
            // The customer and product joins are inner joins, so a contract whose customer or
            // product row is missing is dropped. The form uses from…DefaultIfEmpty, a left join,
            // so a contract with no form stays in the list with the flag false.
            return (from ctr in db.TAB_ContratosGraos
                    join cli in db.TAB_Clientes on ctr.CodClientes equals cli.Cod
                    join prod in db.TAB_Produtos on ctr.CodProdutos equals prod.Cod
                    from forma in db.TAB_ContratosGraosCPRFormas.Where(x => x.Cod == ctr.CodContratosGraosCPRFormas).DefaultIfEmpty()
                    select new MV_ContratosVenda
                    {
                        // Null codes and quantities become 0 so the view's members need no nulls.
                        // The flag is true only when a form exists and its flag is exactly true; a
                        // null flag counts as false.
                        CodEmpresas = ctr.CodEmpresas ?? 0,
                        CodClientes = ctr.CodClientes ?? 0,
                        Clientes = cli.Descricao,
                        CodProdutos = ctr.CodProdutos ?? 0,
                        CodContratosGraos = ctr.Cod,
                        NumeroContrato = ctr.Numero,
                        DataEmissao = ctr.Data,
                        DataVencimento = ctr.DataVencimento,
                        Safra = ctr.Safra,
                        PesoSaco = prod.PesoSaco ?? 0,
                        Quantidade = (int)(ctr.Quantidade ?? 0),
                        Preco = ctr.ValorUnitario ?? 0,
                        ReferenciarContratosCompraCPR = forma != null && forma.ReferenciarContratosCompraCPR == true
                    })
                    .AsExpandable()
                    .Where(MontaFiltros())
                    .OrderBy(x => x.DataEmissao).ThenBy(x => x.CodContratosGraos);
        }

        /// <summary>
        /// The purchase/CPR contracts the listed sale contracts reference, with their producer,
        /// quantity and price per sack.
        /// </summary>
        private IQueryable<MV_ContratosCompraCPR> QueryContratosCompraCPR()
        {
            // The codes are copied into a list so Contains becomes a list of values in the query.
            // With an empty list, no purchase contract is returned.
            List<int> codContratosGraos = listaContratosVenda.Select(x => x.CodContratosGraos).ToList();

            // Each reference row gives one row, so a CPR referenced by two sale contracts appears
            // twice, once under each.
            return from refe in db.TAB_ContratosGraosReferenciasContratosGraosCPR
                   join cpr in db.TAB_ContratosGraosCPR on refe.CodContratosGraosCPR equals cpr.Cod
                   join cli in db.TAB_Clientes on cpr.CodClientes equals cli.Cod
                   join prod in db.TAB_Produtos on cpr.CodProdutos equals prod.Cod
                   where codContratosGraos.Contains(refe.CodContratosGraos ?? 0)
                   orderby cpr.DataVencimento, cpr.Cod
                   select new MV_ContratosCompraCPR
                   {
                       // CodContratosGraos comes from the reference row and ties the CPR to its
                       // sale contract. A null code becomes 0. NumeroCPR holds the CPR's key Cod.
                       CodContratosGraos = refe.CodContratosGraos ?? 0,
                       CodClientes = cpr.CodClientes ?? 0,
                       Clientes = cli.Descricao,
                       NumeroCPR = cpr.Cod,
                       DataVencimento = cpr.DataVencimento,
                       Quantidade = cpr.Quantidade ?? 0,
                       Preco = cpr.ValorSaca ?? 0,
                       PesoSaco = prod.PesoSaco ?? 0
                   };
        }
    }
}
