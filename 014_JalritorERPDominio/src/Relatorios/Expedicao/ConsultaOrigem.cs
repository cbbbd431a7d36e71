/*
 * Whether an expedition report query starts from orders or from expeditions.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Expedicao
{
    public enum ConsultaOrigem
    {
        Pedido = 1,
        Expedicao = 2
    }
}
