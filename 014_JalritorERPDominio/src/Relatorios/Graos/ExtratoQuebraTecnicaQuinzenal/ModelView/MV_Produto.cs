namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal.ModelView
{
    /// <summary>
    /// The stored product with its grain rates: the fortnight's shrinkage percentage and storage
    /// fee per sack, and its sack weight (never 0: CarregaProduto puts 1).
    /// </summary>
    public class MV_Produto
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public decimal PercentualTaxaQuebraTecnicaDiariaPeso { get; set; }
        public decimal ValorTaxaArmazenagemDiariaSC { get; set; }
        public int CodCulturas { get; set; }
        public decimal PesoSaco { get; set; }
    }
}
