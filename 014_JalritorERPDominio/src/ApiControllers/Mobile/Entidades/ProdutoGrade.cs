using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A product grid (its row and column captions) as the mobile app reads it.
    /// </summary>
    public class ProdutoGrade
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string DescricaoColuna { get; set; }
        public string DescricaoLinha { get; set; }
        public DateTime? DataUltimaAlteracao { get; set; }
    }
}
