/*
 * Result holder with a success flag, an untyped error list and a list of card-brand records. Only
 * the record list is created by the constructor, so Erros starts null until it is assigned.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class BandeiraCartaoDeliveryIntegradoRetorno
    {
        public BandeiraCartaoDeliveryIntegradoRetorno()
        {
            ListaBandeiraCartaoDeliveryIntegradas = new List<BandeiraCartaoDeliveryDados>();
        }
        
        public bool Sucesso { get; set; }

        public List<Object> Erros { get; set; }

        public List<BandeiraCartaoDeliveryDados> ListaBandeiraCartaoDeliveryIntegradas { get; set; }

    }
}
