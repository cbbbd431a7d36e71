using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// One of the general settings' stock-type slots as the mobile app reads it; Cod is the slot number.
    /// </summary>
    public class TipoEstoque
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public bool ControlarCliente { get; set; }
        public bool? ControlarGradeLote { get; set; }
    }
}
