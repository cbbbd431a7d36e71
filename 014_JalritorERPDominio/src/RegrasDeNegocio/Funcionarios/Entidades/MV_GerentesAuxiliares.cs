/*
 * View model linking an employee to a GerentesAuxiliares entry and its description, used for
 * listing and saving.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios.Entidades
{
    public class MV_GerentesAuxiliares
    {
        public int Cod { get; set; }

        public int CodFuncionarios { get; set; }

        public int CodFuncionariosGerentesAuxiliares { get; set; }

        public string Descricao { get; set; }
    }
}
