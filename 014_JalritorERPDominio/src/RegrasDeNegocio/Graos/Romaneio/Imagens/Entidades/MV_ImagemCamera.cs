using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio.Imagens.Entidades
{
    /// <summary>
    /// One image captured from a scale camera, as GravarRomaneioImagens.GravarImagemUsuario stores
    /// it on a ticket: Id tells the captures apart (the last one saves), the camera and capture
    /// time go to the ticket image.
    /// </summary>
    public class MV_ImagemCamera
    {
        public int Id { get; set; }

        public int CodGraosBalancaCameras { get; set; }

        public DateTime? DataCaptura { get; set; }

        public byte[] ImagemBytes { get; set; }
    }
}
