using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Conjunto de Atributos indica qual sistema está vinculado
    /// </summary>
    public enum ConjuntoAtributos
    {
        /// <summary>
        /// The system that the attribute set is linked to.
        /// </summary>
        [Description("ERP")]
        ERP = 1,

        [Description("CRM")]
        CRM = 2
    }
}
