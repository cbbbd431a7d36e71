/*
 * Holds one mobile menu entry's code, type code, optional subtype code, description, minimum
 * version text and sort order.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades.Menus
{
    public class MenuMobile
    {
        public int Cod { get; set; }
        public int CodMenuMobileTipo { get; set; }
        public int? CodMenuMobileSubTipo { get; set; }
        public string Descricao { get; set; }
        public string VersaoMinima { get; set; }
        public int Ordem { get; set; }
    }
}
