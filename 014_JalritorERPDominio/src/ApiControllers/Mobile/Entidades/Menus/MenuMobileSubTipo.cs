/*
 * Holds a mobile menu subtype's code, description, parent type code and sort order.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades.Menus
{
    public class MenuMobileSubTipo
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int CodMenuMobileTipo { get; set; }
        public int Ordem { get; set; }
    }
}
