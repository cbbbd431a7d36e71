namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST
{
    /// <summary>
    /// Representa o tipo de movimento dos itens de ressarcimento do ICMS ST dos aplicativos PAF-ECF
    /// </summary>
    public enum TipoMovimento
    {
        /// <summary>
        /// Representa as entradas (compra e devolução) de mercadorias sujeito a ressarcimento do ICMS ST nos aplicativos PAF-ECF
        /// </summary>
        Entradas,
        /// <summary>
        /// Representa saídas(venda e devolução) de mercadorias sujeito a ressarcimento do ICMS ST nos aplicativos PAF-ECF
        /// </summary>
        Saidas
    }
}
