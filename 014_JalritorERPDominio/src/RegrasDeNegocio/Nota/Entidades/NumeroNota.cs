/*
 * Holds one note-numbering entry: the configurator key, company, series, model and number.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.Entidades
{
    public class NumeroNota
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public string Serie { get; set; }
        public string Modelo { get; set; }
        public int Numero { get; set; }
    }
}
