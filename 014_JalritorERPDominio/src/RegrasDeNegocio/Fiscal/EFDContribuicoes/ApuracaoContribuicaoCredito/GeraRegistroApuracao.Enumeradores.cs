/*
 * Two nested enums of GeraRegistroApuracao give fixed numeric codes, and their explicit values
 * matter wherever they are cast.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito
{
    public partial class GeraRegistroApuracao
    {
        /// <summary>
        /// The enum is backed by a byte and starts at 1, so the default value 0 matches no named
        /// member.
        /// </summary>
        public enum CodigoTipoContribuicaoApurada : byte
        {
            AliquotaBasica = 1,
            AliquotaEspecificas = 2
        }

        /// <summary>
        /// The default value 0 is UtilizacaoTotal.
        /// </summary>
        public enum IndicadorUtilizacaoCredito
        {
            UtilizacaoTotal = 0,
            UtilizacaoParcial = 1
        }
    }
}
