/*
 * Names two marketplaces with explicit values 1 and 2; the default 0 names neither.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoMarketplace
{
    public enum Marketplace
    {
        [Description("B2W")]
        B2W = 1,
        [Description("Magazine Luiza")]
        MagazineLuiza = 2
    }
}
