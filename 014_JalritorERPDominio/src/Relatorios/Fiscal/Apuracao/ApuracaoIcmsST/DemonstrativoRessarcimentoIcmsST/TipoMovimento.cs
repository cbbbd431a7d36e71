
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.Apuracao.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST
{
    /// <summary>
    /// Enumerador do tipo de movimento do item
    /// </summary>
    public enum TipoMovimento
    {
        /// <summary>
        /// Direction of the item movement; zero is Entradas.
        /// </summary>
        Entradas = 0,
        Saidas = 1
    }

}
