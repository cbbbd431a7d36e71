using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A file attached to an invoice as the mobile app sends and reads it: the file's content comes
    /// in ArquivoBase64; Source is where an image can be read back.
    /// </summary>
    public class NotaArquivo
    {
        public int Cod { get; set; }
        public int CodMobile { get; set; }
        public int CodNota { get; set; }
        public int CodUsuario { get; set; }
        public DateTime Data { get; set; }
        public string Descricao { get; set; }
        public string NomeArquivo { get; set; }
        public string ArquivoBase64 { get; set; }
        public string Source { get; set; }
    }
}
