/*
 * Attachment kind in a video library: the video itself or its cover.
 */
namespace Jalritor.Util
{
    public enum TipoAnexoVideoBiblioteca
    {
        Video = 1,
        CapaVideo = 2
    }
}
