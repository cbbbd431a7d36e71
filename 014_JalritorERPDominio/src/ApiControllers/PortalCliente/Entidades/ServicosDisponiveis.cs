/*
 * Twelve members numbered consecutively from 1 to 12, with no Description attributes; the default
 * value 0 names no member.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    public enum ServicosDisponiveis
    {
        Inicio = 1,
        ConsultaPedidos = 2,
        ContasPagarReceber = 3,
        InformeRendimentos = 4,
        SaldoGraos = 5,
        Contato = 6,
        Usuario = 7,
        Rastreabilidade = 8,
        LancamentoEstoques = 9,
        NovoPedido = 10,
        Carrinho = 11,
        PedidosDetalhe = 12 
    }
}
