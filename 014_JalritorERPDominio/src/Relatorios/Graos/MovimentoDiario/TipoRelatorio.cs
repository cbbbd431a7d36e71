
namespace Jalritor.ERP.Dominio.Relatorios.Graos.MovimentoDiario
{
    /// <summary>
    /// Enumerador de escolha do tipo de relatorio
    /// </summary>
    public enum TipoRelatorio
    {
        /// <summary>
        /// The member names carry accents; zero is Sintético.
        /// </summary>
        Sintético = 0,
        Analítico = 1
    }
}
