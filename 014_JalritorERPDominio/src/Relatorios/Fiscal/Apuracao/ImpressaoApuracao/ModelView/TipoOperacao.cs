
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.Apuracao.ImpressaoApuracao.ModelView
{
    /// <summary>
    /// Enumerador do tipo de operação
    /// </summary>
    public enum TipoOperacao
    {
        /// <summary>
        /// Direction of the operation; zero is Entrada.
        /// </summary>
        Entrada = 0,
        Saida = 1
    }
}
