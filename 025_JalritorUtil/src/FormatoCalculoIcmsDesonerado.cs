using System.ComponentModel;

namespace Jalritor.Util
{
    /// <summary>
    /// The numbers 1 and 2 may be stored, so keep them fixed when adding members.
    /// </summary>
    public enum FormatoCalculoIcmsDesonerado
    {
        [Description("Base Simples")]
        BaseSimples = 1,

        [Description("Base Por Dentro(IN GSE N°1563 - GO)")]
        BasePorDentroINGSE1563GO = 2,

        /// <summary>
        /// A rule saved without a format; the tax engine treats it as format 1.
        /// </summary>
        [Description("Não Informado")]
        NaoInformado_AssumeRegraFormato1 = 0,
    }
}
