// Members of TAB_ECommerceProdutosDisponivel that the e-commerce order integration writes
// (IntegrarPedidos.GravaProdutoAlteracaoDisponivel: one row per product whose available stock
// changed, with the time of the change); the map leaves them to EF's conventions.
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ECommerceProdutosDisponivel
    {
        public int CodProdutos { get; set; }
        public DateTime? DataUltimaAlteracao { get; set; }
    }
}
