/*
 * Two ways of generating a sale price: MRK (1) and MC (2).
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoGeracaoPrecoVenda
    {
        [Description("MRK")]
        MRK = 1,
        [Description("MC")]
        MC = 2
    }
}
