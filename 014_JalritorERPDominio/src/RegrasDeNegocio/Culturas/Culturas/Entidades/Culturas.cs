using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Culturas.Culturas.Entidades
{
    /// <summary>
    /// Crop record as the rules receive it: its type, seed species, portal code and, for a new
    /// crop, the state integration codes saved with it.
    /// </summary>
    public class Culturas
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int? CodCulturasTipos { get; set; }
        public int? CodEspeciesSementes { get; set; }
        public int? CodCulturasIntegracaoReceituarioPortal { get; set; }

        public List<CulturasIntegracoes.Entidades.CulturasIntegracoes> CulturasIntegracoes { get; set; }

        public Culturas()
        {
            CulturasIntegracoes = new List<CulturasIntegracoes.Entidades.CulturasIntegracoes>();
        }
    }
}
