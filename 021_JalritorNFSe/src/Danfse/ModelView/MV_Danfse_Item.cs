namespace Jalritor.NFS_e.Danfse.ModelView
{
    /// <summary>
    /// One line of the DANFSe items subreport (data set dst_Itens); the blank lines that fill the
    /// page are items with nothing set.
    /// </summary>
    public class MV_Danfse_Item
    {
        public string Descricao { get; set; }
        public string ObservacoesNF { get; set; }
        public decimal Quantidade { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal ValorTotal { get; set; }
    }
}
