/*
 * Whether a status is a registered entry or comes from an SQL command.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum StatusTipo
    {
        [Description("Status Cadastrado")]
        StatusCadastrado = 1,

        [Description("Comando SQL")]
        ComandoSQL = 2
    }
}
