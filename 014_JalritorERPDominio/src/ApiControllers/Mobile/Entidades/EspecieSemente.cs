using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A seed species and its maximum areas per seed category, as the mobile app reads it.
    /// </summary>
    public class EspecieSemente
    {
        public int Cod { get; set; }
        public decimal? AreaMaximaBasica { get; set; }
        public decimal? AreaMaximaC1 { get; set; }
        public decimal? AreaMaximaC2 { get; set; }
        public decimal? AreaMaximaS1S2 { get; set; }
        public string Descricao { get; set; }
        public string NomeCientifico { get; set; }
    }
}
