
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.Apuracao.ApuracaoIcmsST.DemonstrativoApuracaoIcmsST
{
    /// <summary>
    /// Enumerador para o tipo do relatório
    /// </summary>
    public enum TipoRelatorio
    {
        /// <summary>
        /// The member names carry accents; code that references them must use the same spelling.
        /// </summary>
        Sintético = 0,
        Analítico = 1
    }
}
