/*
 * Store status with a description, a sub-description and a list of detail entries, each giving a
 * reason and details; the constructor creates the list empty, so callers can add entries without a
 * null check.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class LojaStatus
    {
        public string Status { get; set; }
        public string Descricao { get; set; }
        public string SubDescricao { get; set; }
        public List<LojaStatusDetalhes> Detalhes { get; set; }
        public LojaStatus()
        {
            Detalhes = new List<LojaStatusDetalhes>();
        }
    }
    public class LojaStatusDetalhes
    {
        public string SubDescricao { get; set; }
        public string Razao { get; set; }
        public string Detalhes { get; set; }
    }
}
