namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// A yes/no column kept as a number (TAB_Produtos.PermiteVendaFracionada).
    /// </summary>
    public enum TipoConfirmacao
    {
        Sim = 1
    }
}
