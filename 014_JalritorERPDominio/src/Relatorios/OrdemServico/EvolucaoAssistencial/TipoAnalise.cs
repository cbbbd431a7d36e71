namespace Jalritor.ERP.Dominio.Relatorios.OrdemServico.EvolucaoAssistencial
{
    /// <summary>
    /// Enumerador do tipo de analíse
    /// </summary>
    public enum TipoAnalise
    {
        /// <summary>
        /// Padrao is the plain analysis; Imagens includes images.
        /// </summary>
        Padrao = 0,
        Imagens = 1
    }
}
