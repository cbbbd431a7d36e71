/*
 * Tax a product fiscal report covers: ICMS, PIS/Cofins or retained ICMS ST.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelacaoFiscalProdutos
{
    public enum TipoRelatorio
    {
        [Description("ICMS")]
        ICMS = 0,
        [Description("Pis Cofins")]
        PISCOFINS = 1,
        [Description("ICMS ST Retido")]
        ICMSSTRetido = 2,
    }
}
