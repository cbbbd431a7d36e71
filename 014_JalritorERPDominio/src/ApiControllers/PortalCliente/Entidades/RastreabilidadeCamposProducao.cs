/*
 * Describes one production field for traceability: property, area, producer, crop, season,
 * cultivar, expected yield, sowing date and location, with its images in ListaImagens.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    public class RastreabilidadeCamposProducao
    {
        public int CodCampo { get; set; }
        public string Propriedade { get; set; }
        public decimal Area { get; set; }
        public string Campo { get; set; }
        public string Produtor { get; set; }
        public string Renasem { get; set; }
        public string Especie { get; set; }
        public string Safra { get; set; }
        public string Cultivar { get; set; }
        public string Categoria { get; set; }
        public decimal ProducaoEstimada { get; set; }
        public int CodCulturasTipos { get; set; }
        public System.DateTime DataSemeadura { get; set; }
        /// <summary>
        /// Location is held as text in three properties, and nothing here parses them or checks
        /// them against each other.
        /// </summary>
        public string CoordenadasArea { get; set; }
        public string Latitude { get; set; }
        public string Longitude { get; set; }
        public string EspecieCultivarAnterior { get; set; }
        
        /// <summary>
        /// Each image may reference a field inscription or a visit record through its nullable
        /// codes.
        /// </summary>
        public List<RastreabilidadeImagens> ListaImagens { get; set; }
    }
}
