/*
 * Flat row for an employee linked to an e-commerce, filled by the listing query and read by the
 * save routine.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Funcionarios.Entidades
{
    public class MV_EcommerceFuncionarios
    {
        public int Cod { get; set; }

        public int CodFuncionarios { get; set; }

        public int CodECommerce { get; set; }

        public string IntegracaoID { get; set; }

        public string Funcionario { get; set; }
    }
}
