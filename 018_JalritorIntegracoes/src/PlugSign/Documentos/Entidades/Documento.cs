namespace Jalritor.Integracoes.PlugSign.Documentos.Entidades
{
    /// <summary>
    /// System-side document view; Arquivo is not filled by the lookup in ConsultarDocumento.
    /// </summary>
    public class Documento
    {
        /// <summary>
        /// ID do Documento no Sistema.
        /// </summary>
        public int IdDocumento { get; set; }
        /// <summary>
        /// Chave do Documento no Sistema.
        /// </summary>
        public string ChaveDocumento { get; set; }
        /// <summary>
        /// ID da Pasta onde o documento está no Sistema.
        /// </summary>
        public int IdPasta { get; set; }
        /// <summary>
        /// Descrição do Arquivo
        /// </summary>
        public string Descricao { get; set; }
        /// <summary>
        /// Status
        /// </summary>
        public string Status { get; set; }
        /// <summary>
        /// Url do Arquivo
        /// </summary>
        public string UrlDownload { get; set; }
        /// <summary>
        /// Arquivo
        /// </summary>
        public string Arquivo { get; set; }
    }
}
