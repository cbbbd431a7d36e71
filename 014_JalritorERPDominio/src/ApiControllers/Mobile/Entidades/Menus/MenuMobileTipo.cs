/*
 * Holds a mobile menu type's code, description and sort order.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades.Menus
{
    public class MenuMobileTipo
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int Ordem { get; set; }
    }
}
