/*
 * Discount on an order: a total value plus a list of named subsidy shares, which the constructor
 * creates empty so the list is never null on a new instance.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class PedidoDescontos
    {
        public decimal Valor { get; set; }
        public List<InformacoesSubsidioDesconto> InformacoesSubsidioDescontos { get; set; }
        public PedidoDescontos()
        {
            InformacoesSubsidioDescontos = new List<InformacoesSubsidioDesconto>();
        }
    }
    public class InformacoesSubsidioDesconto
    {
        public string Nome { get; set; }
        public decimal Valor { get; set; }
    }
}
