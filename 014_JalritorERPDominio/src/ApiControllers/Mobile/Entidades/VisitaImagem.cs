using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A photo of a customer visit as the mobile app sends and reads it; the image's content comes
    /// in ArquivoBase64, with where and when it was taken.
    /// </summary>
    public class VisitaImagem
    {
        public int Cod { get; set; }
        public int CodVisita { get; set; }
        public string Legenda { get; set; }
        public string NomeArquivo { get; set; }
        public string ArquivoBase64 { get; set; }
        public double? Latitude { get; set; }
        public double? Longitude { get; set; }
        public DateTime? DataRegistro { get; set; }
        /// <summary>
        /// The image's path on the site (Imagens/ClientesVisitas/visit/file), set once read.
        /// </summary>
        public string Source { get; set; }
    }
}
