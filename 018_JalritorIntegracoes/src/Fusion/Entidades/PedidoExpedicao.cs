/*
 * Pairs one order's Entrega with its Carga. Adicionar sets IntegradaFusion to true on every item
 * after a send that succeeds.
 */
namespace Jalritor.Integracoes.Fusion.Entidades
{
    public class PedidoExpedicao
    {
        #region "Propriedades"

        public Entrega Entrega { get; set; }

        public Carga Carga { get; set; }

        public bool IntegradaFusion { get; set; }

        #endregion "Propriedades"
    }
}
