namespace Jalritor.ERP.Dominio.Relatorios.Graos.ContratosComissaoCorretora
{

    /// <summary>
    /// Enumerador do tipo de análise
    /// </summary>
    public enum TipoAnalise
    {
        /// <summary>
        /// Groups the commission report by broker or by salesperson.
        /// </summary>
        Corretora = 0,
        Vendedor = 1
    }
}
