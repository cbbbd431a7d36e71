/*
 * Field ownership: own (0, the default) or a third party's (1).
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
    public enum TipoCampo
    {
        [Description("Próprio")]
        Proprio = 0,
        [Description("Terceiro")]
        Terceiro = 1
    }
}
