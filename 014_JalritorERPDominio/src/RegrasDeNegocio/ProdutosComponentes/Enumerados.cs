/*
 * Origin codes that select the module handling a component operation.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes
{
    public class Enumerados
    {
        public enum Origem
        {
            PedidosItens = 1,
            OrdensServicosProdutos = 2,
        }
    }
}
