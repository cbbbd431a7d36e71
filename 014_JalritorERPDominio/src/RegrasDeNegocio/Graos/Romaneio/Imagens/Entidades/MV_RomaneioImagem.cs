/*
 * Input for GravarImagem, which copies these values onto a TAB_RomaneiosImagens row; a positive
 * Cod updates that stored row, otherwise a new row is created.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio.Imagens.Entidades
{
    public class MV_RomaneioImagem
    {
        public int Cod { get; set; }

        public int? CodGraosBalancaCameras { get; set; }

        public TipoImagemRomaneio TipoImagemRomaneio { get; set; }

        public byte[] ImagemBytes { get; set; }

        public int? CodRomaneio { get; set; }

        public int? CodUsuario { get; set; }

        public DateTime Data { get; set; }

        public DateTime? DataTemporaria { get; set; }
    }
}
