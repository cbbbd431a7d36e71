/*
 * Holds one field name and its value, both as strings.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades
{
    public class MV_Filtros
    {
        public string Campo { get; set; }
        public string Valor { get; set; }
    }
}
