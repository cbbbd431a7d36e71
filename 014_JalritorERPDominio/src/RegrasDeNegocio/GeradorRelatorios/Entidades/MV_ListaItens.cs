/*
 * Holds one list item's code and description, both as strings.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades
{
    public class MV_ListaItens
    {
        public string CodItem { get; set; }
        public string DescricaoItem { get; set; }
    }
}
