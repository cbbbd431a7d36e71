namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCentrosCusto.Entidades
{
    /// <summary>
    /// The part of a title's value that goes to one cost centre (and sub-centre), as a title is
    /// saved with its split.
    /// </summary>
    public class MV_TitulosCentrosCusto
    {
        public int Cod { get; set; }
        public int CodFinanceiroTitulos { get; set; }
        public int CodCentrosCusto { get; set; }
        public int? CodSubCentrosCusto { get; set; }
        public decimal Valor { get; set; }
    }
}
