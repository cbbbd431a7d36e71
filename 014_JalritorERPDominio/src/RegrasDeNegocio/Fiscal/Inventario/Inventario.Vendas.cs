// The products left out of the motive-02 inventory, which SQLInventarioEFD reads through
// BuscaProdutosVendasDentroEstadoICMSTributado.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.Inventario
{
    public partial class Inventario
    {
        /// <summary>
        /// The products the company sold, up to the inventory date, in normal sale notes to clients
        /// of its own state with ICMS debited on the item. Only products whose NCM starts with one
        /// of ncms are taken, or, without NCMs, whose CEST starts with one of cests; with neither,
        /// every such product.
        /// </summary>
        private List<int> BuscaProdutosVendasDentroEstadoICMSTributado(int codEmpresas, DateTime data, List<string> ncms, List<string> cests)
        {
            DateTime dataFinal = data.Date.AddDays(1);

            string estadoEmpresa = (from emp in _db.TAB_Empresas
                                    join cid in _db.TAB_Cidades on emp.CodCidades equals cid.Cod
                                    where emp.Cod == codEmpresas
                                    select cid.Estado).FirstOrDefault();

            var produtos = (from it in _db.TAB_NotasItens
                            join nt in _db.TAB_Notas on it.CodNotas equals nt.Cod
                            join nat in _db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat.Cod
                            join cli in _db.TAB_Clientes on nt.CodClientes equals cli.Cod
                            join cid in _db.TAB_Cidades on cli.CodCidades equals cid.Cod
                            join prod in _db.TAB_Produtos on it.CodProdutos equals prod.Cod
                            where nt.CodEmpresas == codEmpresas
                                  && nt.Situacao == "N"
                                  && nt.DataEmissao < dataFinal
                                  && nat.VendaMercadorias == true
                                  && cid.Estado == estadoEmpresa
                                  && (it.ValorICM ?? 0) > 0
                            select new { prod.Cod, prod.NCM, prod.CEST })
                            .Distinct().ToList();

            if (ncms != null && ncms.Count > 0)
                produtos = produtos.Where(p => p.NCM != null && ncms.Any(ncm => p.NCM.StartsWith(ncm.Trim()))).ToList();
            else if (cests != null && cests.Count > 0)
                produtos = produtos.Where(p => p.CEST != null && cests.Any(cest => p.CEST.StartsWith(cest.Trim()))).ToList();

            return produtos.Select(p => p.Cod).Distinct().OrderBy(cod => cod).ToList();
        }
    }
}
