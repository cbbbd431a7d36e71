using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CentrosCusto.Entidades
{
    /// <summary>
    /// One cost center chosen in a filter, with its sub-center; a sub-center of 0 stands for
    /// every sub-center of the center. Lists of it travel as JSON in a filter's value.
    /// </summary>
    [Serializable]
    public class MV_CentrosCusto
    {
        public int CodCentrosCusto { get; set; }
        public string DescricaoCentrosCusto { get; set; }
        public int CodSubCentrosCusto { get; set; }
        public string DescricaoSubCentrosCusto { get; set; }
    }
}
