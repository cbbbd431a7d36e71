/*
 * Holds one company's link to an e-commerce portal and its integration flags. Editar tells
 * GravarEmpresasEstoquePortal whether to update the row with key Cod or to insert a new one.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.EmpresasEstoquePortal.Entidades
{
    public class MV_EcommerceEmpresasEstoquePortal
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public string DescricaoEmpresas { get; set; }
        public bool IntegrarEstoque { get; set; }
        public bool IntegrarPedidos { get; set; }
        public bool IntegrarFinanceiro { get; set; }
        public bool IntegrarSaldoGraos { get; set; }
        public bool IntegrarInformeRendimentos { get; set; }
        public bool Editar { get; set; }
        public MV_EcommerceEmpresasEstoquePortal() { }
    }
}
