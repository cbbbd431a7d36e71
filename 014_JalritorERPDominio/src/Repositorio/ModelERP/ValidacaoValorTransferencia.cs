/*
 * Cost a transfer value is validated against: average cost (0, the default), cost, or no
 * validation.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum ValidacaoValorTransferencia
    {
        [Description("Custo Médio")]
        CustoMedio = 0,
        [Description("Custo")]
        Custo = 1,
        [Description("Não Validar")]
        NaoValidar = 2,
    }
}
