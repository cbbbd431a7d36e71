/*
 * Result holder with a success flag, untyped errors and product group records. Only the group list
 * is created in the constructor, so Erros starts null.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoGrupoDeliveryIntegradoRetorno
    {
        public ProdutoGrupoDeliveryIntegradoRetorno()
        {
            ListaProdutoGruposDeliveryIntegrados = new List<ProdutoGrupoDeliveryDados>();
        }

        public bool Sucesso { get; set; }

        public List<Object> Erros { get; set; }

        public List<ProdutoGrupoDeliveryDados> ListaProdutoGruposDeliveryIntegrados { get; set; }
    }
}
