/*
 * Balance grouping kinds numbered 1 to 5, from Acertos to Funcionario, with labels that repeat the
 * member names without accents.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Entidades
{
    public enum TipoAgrupamentoSaldo
    {
        [Description("Acertos")]
        Acertos = 1,
        [Description("Creditos")]
        Creditos = 2,
        [Description("Debitos")]
        Debitos = 3,
        [Description("DebitoPedidos")]
        DebitoPedidos = 4,
        [Description("Funcionario")]
        Funcionario = 5
    }
}
