using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A signature of an invoice as the mobile app sends and reads it; CodMobile is the record's
    /// code on the device.
    /// </summary>
    public class NotaAssinatura
    {
        public int Cod { get; set; }
        public int CodMobile { get; set; }
        public int CodNota { get; set; }
        public int? CodUsuario { get; set; }
        public bool Assinado { get; set; }
        public NotasAssinaturasDocumento Documento { get; set; }
        public DateTime? DataAssinatura { get; set; }
    }
}
