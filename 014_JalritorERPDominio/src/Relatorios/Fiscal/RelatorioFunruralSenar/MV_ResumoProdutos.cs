namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFunruralSenar
{
    /// <summary>
    /// One product of the report's purchase notes with its FUNDEINFRA total.
    /// </summary>
    public class MV_ResumoProdutos
    {
        public int? CodProdutos { get; set; }
        public string DescricaoProduto { get; set; }
        public decimal? ValorFUNDEINFRA { get; set; }
    }
}
