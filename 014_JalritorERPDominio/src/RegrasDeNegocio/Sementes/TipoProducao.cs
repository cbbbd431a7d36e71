/*
 * Source process of a seed production, with display Descriptions.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes
{
    /// <summary>
    /// Enumerador do tipo de Processo de Origem
    /// </summary>
    public enum TipoProducao
    {
        [Description("Produção de Sementes")]
        ProducaoSementes = 0,
        [Description("Produção MRP Nova Análise")]
        ProducaoMRPNovaAnalise = 1,
        [Description("Produção MRP Análise Materia-Prima")]
        ProducaoMRPAnaliseMateriaPrima = 2,
        /// <summary>
        /// None is 3, not 0, so the default value of an unset field is ProducaoSementes rather than
        /// None.
        /// </summary>
        [Description("None")]
        None = 3
    }
}
