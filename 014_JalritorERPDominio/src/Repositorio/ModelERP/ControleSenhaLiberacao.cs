/*
 * Release password control modes; NaoUtilizar is 0, the default of an unset field.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador do controle de senhas de libração
    /// </summary>
    public enum ControleSenhaLiberacao
    {
        [Description("Não Utilizar")]
        NaoUtilizar = 0,
        [Description("Senha Temporária")]
        SenhaTemporaria = 1,
        /// <summary>
        /// Declared before SenhaCadastradaUsuario but valued 3 against its 2, so listing order and
        /// numeric order differ.
        /// </summary>
        [Description("Senha Temporária com Liberação Remota")]
        SenhaTemporariaLiberacaoRemota = 3,
        [Description("Senha Cadastrada no Usuário")]
        SenhaCadastradaUsuario = 2
    }
}
