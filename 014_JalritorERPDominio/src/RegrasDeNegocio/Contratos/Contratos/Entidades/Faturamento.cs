/*
 * Tells contract billing from sale billing with values 1 and 2; the default 0 names neither.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos.Entidades
{
    public enum Faturamento
    {
        [Description("Contrato")]
        FaturamentoContrato = 1,
        [Description("Venda")]
        FaturamentoVenda = 2
    }

}
