/*
 * Byte-backed cooperative society types numbered 1 to 6, with Portuguese display descriptions.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum TipoSociedadeCooperativa : byte
    {
        [Description("Cooperativa de Produção Agropecuária")]
        CooperativaProducaoAgropecuaria = 1,

        [Description("Cooperativa de Consumo")]
        CooperativaConsumo = 2,

        [Description("Cooperativa de Crédito")]
        CooperativaCredito = 3,

        [Description("Cooperativa de Eletrificação Rural")]
        CooperativaEletrificacaoRural = 4,

        [Description("Cooperativa de Transporte Rodoviário de Cargas")]
        CooperativaTransporteRodoviarioCargas = 5,

        [Description("Cooperativa de Médicos")]
        CooperativaMedicos = 6,

        /// <summary>
        /// Outras jumps to 99, leaving codes 7 to 98 without a member, so the values are not
        /// contiguous.
        /// </summary>
        [Description("Outras")]
        Outras = 99
    }
}
