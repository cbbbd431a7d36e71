/*
 * Report detail level; with implicit values, Sintético is 0, which is also the default.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoApuracaoIcmsST
{
    public enum TipoRelatorio
    {
        Sintético,
        Analítico
    }
}
