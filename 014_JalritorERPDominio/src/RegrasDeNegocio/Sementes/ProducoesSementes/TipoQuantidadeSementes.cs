/*
 * Unit a seed quantity is expressed in: weight in kilograms or a count of seeds.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.ProducoesSementes
{
    /// <summary>
    /// Tipos Quantidade de Sementes
    /// </summary>
    public enum TipoQuantidadeSementes
    {
        [Description("KG")]
        KG = 1,
        [Description("Número de Sementes")]
        NumeroSementes = 2
    }
}
