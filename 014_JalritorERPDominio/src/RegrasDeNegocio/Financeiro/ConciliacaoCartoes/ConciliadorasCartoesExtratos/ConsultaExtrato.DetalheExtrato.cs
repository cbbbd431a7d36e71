/*
 * Returns the grid values for one card-reconciliation statement record, selected by its Cod, using
 * the _db context that the rest of the ConsultaExtrato class supplies.
 */
using static Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos.Entidades;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos
{
    public partial class ConsultaExtrato
    {

        public List<DadosGrid> RetornaDetalheExtrato(int codExtrato)
        {
            // The projection runs in the database. No match gives an empty list, and nullable fees
            // map to 0. Fields not listed, such as dates, Bandeira and Saldo, keep their defaults.
            return _db.TAB_ConciliadorasCartoesExtratos.Where(ext => ext.Cod == codExtrato).Select(ext => new DadosGrid
            {
                Cod = ext.Cod,
                ValorParcela = ext.ValorBruto,
                ValorTaxaCartao = ext.ValorTaxa ?? 0,
                ValorLiquido = ext.ValorLiquido,
                ValorTaxaAntecipacao = ext.ValorTaxaAntecipacao ?? 0
            }).ToList();
        }
    }
}
