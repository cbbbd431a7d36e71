/*
 * Five TEF transaction kinds with implicit values 0 to 4; Venda is the default.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades
{
    public enum TipoTransacao
    {
        Venda,
        Confirmacao,
        Cancelamento,
        Administrativa,
        VendaConfirmada
    }

}
