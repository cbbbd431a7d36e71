/*
 * Plain data holder with no logic: an integer key, an integer link code, Serie and Modelo strings,
 * and a long Numero.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.Entidades
{
    public class ConfiguradorNumeracoes
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public string Serie { get; set; }
        public string Modelo { get; set; }
        public long Numero { get; set; }
    }
}
