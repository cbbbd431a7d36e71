using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Culturas.CulturasIntegracoes.Entidades
{
    /// <summary>
    /// The code by which a crop is known to one state integration.
    /// </summary>
    public class CulturasIntegracoes
    {
        /// <summary>
        /// Link to a crop that may not be saved yet; when set, it is used instead of CodCulturas.
        /// </summary>
        internal TAB_Culturas TAB_Culturas { get; set; }

        public int Cod { get; set; }
        public int CodCulturas { get; set; }
        public TipoIntegracao TipoIntegracao { get; set; }
        public string CodigoIntegracao { get; set; }
        public string Descricao { get; set; }
    }
}
