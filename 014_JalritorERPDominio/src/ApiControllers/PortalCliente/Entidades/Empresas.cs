/*
 * Company row with a code, a name and five flags marking which data, such as stock, orders and
 * financial records, is integrated.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    class Empresas
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public bool IntegrarEstoque { get; set; }
        public bool IntegrarPedidos { get; set; }
        public bool IntegrarFinanceiro { get; set; }
        public bool IntegrarSaldoGraos { get; set; }
        public bool IntegrarInformeRendimentos {get;set;}
    }
}
