/*
 * Result of saving product groups: a success flag and untyped errors.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    class SalvarProdutoGrupoResponse
    {
        public bool sucesso { get; set; }
        public List<object> erros { get; set; }
    }
}
