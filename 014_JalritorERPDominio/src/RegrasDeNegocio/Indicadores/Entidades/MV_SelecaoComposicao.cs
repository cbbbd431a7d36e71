namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades
{
    /// <summary>
    /// One component of a composed indicator's formula: the indicator or statement line it reads
    /// (Cod), the SQL variable that holds its value and the column summed for it.
    /// </summary>
    public class MV_SelecaoComposicao
    {
        public int Cod { get; set; }
        public string VariavelSql { get; set; }
        public string ColunaSqlIndicador { get; set; }
    }
}
