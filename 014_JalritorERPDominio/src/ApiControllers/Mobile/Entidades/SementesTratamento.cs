using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A seed treatment as the mobile app reads it.
    /// </summary>
    public class SementesTratamento
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
