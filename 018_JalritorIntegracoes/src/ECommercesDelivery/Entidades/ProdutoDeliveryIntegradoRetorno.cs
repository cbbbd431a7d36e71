/*
 * Result holder with a success flag, untyped errors and product records. The constructor creates
 * only the product list, so Erros is null until assigned.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoDeliveryIntegradoRetorno
    {
        public ProdutoDeliveryIntegradoRetorno()
        {
            ListaProdutoDeliveryIntegrado = new List<ProdutoDeliveryIntegradoDados>();
        }

        public bool Sucesso { get; set; }

        public List<Object> Erros { get; set; }

        public List<ProdutoDeliveryIntegradoDados> ListaProdutoDeliveryIntegrado { get; set; }

    }
}
