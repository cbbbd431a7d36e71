/*
 * Flat view of one client linked to a route point, with the client's description and its Ordem
 * position there.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos.Clientes.Entidades
{
    public class MV_RotasPontosClientes
    {
        public int Cod { get; set; }
        public int CodRotasPontos { get; set; }
        public int CodClientes { get; set; }
        public string DescricaoClientes { get; set; }
        public int Ordem { get; set; }
    }
}
