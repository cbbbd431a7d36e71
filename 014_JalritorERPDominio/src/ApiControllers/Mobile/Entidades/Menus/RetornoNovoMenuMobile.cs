/*
 * Bundles menu entries, types and subtypes in three lists, which stay null until assigned.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades.Menus
{
    public class RetornoNovoMenuMobile
    {
        public List<MenuMobile> Menus { get; set; }
        public List<MenuMobileTipo> MenuTipos { get; set; }
        public List<MenuMobileSubTipo> MenuSubTipos { get; set; }
    }
}
