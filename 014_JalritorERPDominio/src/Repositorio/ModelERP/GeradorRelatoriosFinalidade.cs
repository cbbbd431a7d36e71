using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador de finalidade do relatório
    /// </summary>
    public enum GeradorRelatoriosFinalidade
    {
        /// <summary>
        /// Either creates a new screen or menu for the report, or attaches it to an existing one.
        /// </summary>
        [Description("Nova tela/menu")]
        NovaTelaMenu = 1,
        [Description("Vincular com tela/menu existente")]
        TelaMenuExistente = 2
    }
}
