using System.ComponentModel;

namespace Jalritor.Integracoes.Cameras.Entidades
{
    /// <summary>
    /// Maker whose integration captures the camera's image; the ERP stores the number with each
    /// camera.
    /// </summary>
    public enum TipoIntegracaoCamera
    {
        [Description("Intelbras")]
        Intelbras = 1
    }
}
