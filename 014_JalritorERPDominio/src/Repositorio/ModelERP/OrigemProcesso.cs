/*
 * Gives the origin of a process, with codes 0, 1, 2 and 9 plus a blank choice.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum OrigemProcesso
    {
        /// <summary>
        /// The blank choice is set to -1 so that the default value 0 means Sefaz, not blank. A
        /// blank origin has to be assigned explicitly.
        /// </summary>
        [Description("")]
        EmBranco = -1,
        [Description("Sefaz")]
        Sefaz = 0,
        [Description("Justiça Federal")]
        JusticaFederal = 1,
        [Description("Justiça Estadual")]
        JusticaEstadual = 2,
        [Description("Outros")]
        Outros = 9
    }
}
