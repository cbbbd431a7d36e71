/*
 * Registration status of a field: registered (0, the default), approved or denied.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
    public enum SituacaoCampo
    {
        [Description("Inscrito")]
        Inscrito = 0,
        [Description("Homologado")]
        Homologado = 1,
        [Description("Denegado")]
        Denegado = 2
    }
}
