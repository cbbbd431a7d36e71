/*
 * Where a CT-e entry came from: invoice entry, which is 0 and the default, or automatic posting,
 * which is 1.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EntradaFornecedor.Transportador.Entidade
{
    public enum OrigemLancamentoCte
    {
        [Description("Entrada de notas")]
        EntradaNotas = 0,
        [Description("LancamentoAutomatico")]
        LancamentoAutomatico = 1
    }

}
