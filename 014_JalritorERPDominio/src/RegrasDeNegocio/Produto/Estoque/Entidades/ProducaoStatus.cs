namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    /// <summary>
    /// Statuses of a production order (TAB_Producao.CodProducaoStatus) the stock rules name; the
    /// available stock's SQL leaves out status 2.
    /// </summary>
    public enum ProducaoStatus
    {
        Cancelada = 2
    }
}
