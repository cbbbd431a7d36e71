using Jalritor.ERP.Dominio.Entidades.ControleEstoque.AcompanhamentoEntregaMateriasPrimas.Lanbelor;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque;
using Jalritor.ERP.Dominio.Entidades.Vendas;
using Jalritor.ERP.Dominio.Entidades.ManutencaoIndustrial;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.AcompanhamentoEntregaMateriasPrimas;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.ColetaPolimeros;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Unlike VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaClientes, this view has no CodClientes,
    /// so its rows cannot be filtered or grouped by customer.
    /// </summary>
    public class VIEW_SaldoVendaEntregaFuturaPeriodo
    {
        public VIEW_SaldoVendaEntregaFuturaPeriodo()
        {

        }

        public int CodEmpresas { get; set; }

        public int CodProdutos { get; set; }

        public System.DateTime DataEmissao { get; set; }

        public decimal Saldo { get; set; }
    }
}
