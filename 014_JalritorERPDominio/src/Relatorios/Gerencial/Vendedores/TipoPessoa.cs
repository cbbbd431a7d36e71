using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendedores
{
    /// <summary>
    /// Enumerador do tipo de pessoa
    /// </summary>
    public enum TipoPessoa
    {
        /// <summary>
        /// Zero is Ambos, so an unset value takes in both individuals and companies.
        /// </summary>
        [Description("Ambos")]
        Ambos = 0,

        [Description("Física")]
        Fisica = 1,
        [Description("Jurídica")]
        Juridica = 2
    }

}
