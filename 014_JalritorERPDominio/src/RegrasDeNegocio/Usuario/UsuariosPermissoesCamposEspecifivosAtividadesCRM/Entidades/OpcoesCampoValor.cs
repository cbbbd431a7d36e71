using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.UsuariosPermissoesCamposEspecifivosAtividadesCRM.Entidades
{
    /// <summary>
    /// Enumerador de opções dos campos de valor quando o tipo de campo for "Campos Dinâmicos"
    /// </summary>
    public enum OpcoesCampoValor
    {
        /// <summary>
        /// Sem restrição para o campo.
        /// </summary>
        [Description("")]
        Branco = 0,
        /// <summary>
        /// Oculta o campo específico das Atividades do menu.
        /// </summary>
        [Description("Ocultar")]
        Ocultar = 1,
        /// <summary>
        /// Bloqueia o campo específico das Atividades do menu para edição do mesmo.
        /// </summary>
        [Description("Bloquear")]
        Bloquear = 2
    }
}
