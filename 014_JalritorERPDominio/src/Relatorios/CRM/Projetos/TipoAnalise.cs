
namespace Jalritor.ERP.Dominio.Relatorios.CRM.Projetos
{
    /// <summary>
    /// Enumerador do tipo de análise para o relatório de Projetos
    /// </summary>
    public enum TipoAnalise
    {
        /// <summary>
        /// Zero is Sintetica here, the reverse of the stock movement TipoAnalise.
        /// </summary>
        Sintetica = 0,
        Analitica = 1
    }
}
