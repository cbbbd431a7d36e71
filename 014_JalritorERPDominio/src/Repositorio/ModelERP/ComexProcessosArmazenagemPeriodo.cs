/*
 * Ordinal storage periods of a foreign trade process, first to fifth; each value equals its
 * ordinal, so Terceiro is 3 and 0 names no period.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador de Período Processos de Armazenagem COMEX
    /// </summary>
    public enum ComexProcessosArmazenagemPeriodo
    {
        [Description("Primeiro")]
        Primeiro = 1,

        [Description("Segundo")]
        Segundo = 2,

        [Description("Terceiro")]
        Terceiro = 3,

        [Description("Quarto")]
        Quarto = 4,

        [Description("Quinto")]
        Quinto = 5

    }
}
