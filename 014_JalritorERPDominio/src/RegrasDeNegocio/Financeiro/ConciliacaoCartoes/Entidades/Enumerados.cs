/*
 * Names card acquirers for card reconciliation; Getnet has the explicit value 1.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Entidades
{
    public enum Enumerados
    {
        [System.ComponentModel.Description("Getnet")]
        Getnet = 1
    }
}
