using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// One cell (row and column) of a product grid as the mobile app reads it.
    /// </summary>
    public class ProdutoGradeTipo
    {
        public int Cod { get; set; }
        public int CodProdutosGrade { get; set; }
        public string Linha { get; set; }
        public string Coluna { get; set; }
        public int OrdemColuna { get; set; }
        public int OrdemLinha { get; set; }
        public DateTime? DataUltimaAlteracao { get; set; }
    }
}
