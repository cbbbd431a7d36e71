/*
 * Carries an external access row's order, client and token into GravarAcessoExterno; a Cod above
 * zero means update.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.AcessoExterno.Entidades
{
    public class MV_AcessoExterno
    {
        public int Cod { get; set; }
        public int CodOrdemCompras { get; set; }
        public int CodClientes { get; set; }
        public string Token { get; set; }
    }
}
