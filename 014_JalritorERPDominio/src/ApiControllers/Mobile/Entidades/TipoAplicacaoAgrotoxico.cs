using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A kind of pesticide application as the mobile app reads it.
    /// </summary>
    public class TipoAplicacaoAgrotoxico
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
