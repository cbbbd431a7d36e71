namespace Jalritor.Util.UI.Email
{
    /// <summary>
    /// Tipos de anexo.
    /// </summary>
    public enum TipoAnexo
    {
        /// <summary>
        /// Um arquivo, utiliza o caminho para enviar o arquivo em anexo.
        /// </summary>
        CaminhoAnexo,

        /// <summary>
        /// Um report view.
        /// </summary>
        ReportViewer,

        /// <summary>
        /// Um conjunto de bytes, por exemplo um arquivo salvo em BD.
        /// </summary>
        Bytes
    }
}
