/*
 * Names marketplaces for marketplace reconciliation, with fixed values 1 for B2W and 2 for
 * Magazine Luiza.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoMarketplace.Entidades
{
    public enum Enumerados
    {
        [System.ComponentModel.Description("B2W")]
        B2W = 1,
        [System.ComponentModel.Description("Magazine Luiza")]
        MagazineLuiza = 2
    }
}
