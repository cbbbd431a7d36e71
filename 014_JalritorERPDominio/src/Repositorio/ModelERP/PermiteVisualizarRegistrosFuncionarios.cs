/*
 * Controls whose employee records a user may view: only employees enabled for that user (0, the
 * default), all employees, or none. The value is stored as a byte.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum PermiteVisualizarRegistrosFuncionarios : byte
    {
        [Description("De Funcionários Habilitados para esse Usuário")]
        DeFuncionariosHabilitados = 0,
        [Description("De Todos os Funcionários")]
        DeTodosFuncionarios = 1,
        [Description("Bloquear Funcionários para esse Usuário")]
        BloquearFuncionarios = 2,
    }
}
