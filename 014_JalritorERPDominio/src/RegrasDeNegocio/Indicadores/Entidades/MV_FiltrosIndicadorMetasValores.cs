namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades
{
    /// <summary>
    /// One custom filter turned into the SQL condition on an indicator's goal values, for the
    /// grouping (ChaveAgrupamento) it applies to, joined to the others by Operador (E/Ou).
    /// </summary>
    public class MV_FiltrosIndicadorMetasValores
    {
        public string CondicaoSql { get; set; }
        public int ChaveAgrupamento { get; set; }
        public Operador Operador { get; set; }
    }
}
