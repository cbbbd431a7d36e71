using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A phone type as the mobile app reads it.
    /// </summary>
    public class TelefoneTipo
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
