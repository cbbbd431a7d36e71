/*
 * Each entry pairs an order and a branch code with a load code.
 */
namespace Jalritor.Integracoes.Fusion.Model
{
    class EntregasCarga
    {
        public string pedido_erp { get; set; }
        public string codigo_erp_filial { get; set; }
        public string carga_erp { get; set; }
    }
}
