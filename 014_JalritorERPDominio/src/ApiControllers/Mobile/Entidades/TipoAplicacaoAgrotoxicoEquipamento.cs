using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// An equipment allowed for a kind of pesticide application, with the equipment's name.
    /// </summary>
    public class TipoAplicacaoAgrotoxicoEquipamento
    {
        public int Cod { get; set; }
        public int CodTiposAplicacaoAgrotoxicos { get; set; }
        public int CodEquipamentos { get; set; }
        public string Equipamento { get; set; }
    }
}
