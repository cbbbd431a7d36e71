/*
 * Read model for a note linked, or available to link, to a guide. It has the note number, date,
 * client, note value, adjustment value and optional guide and user codes.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS.Entidades
{
    public class MV_GuiaICMSDocumentos
    {
        public int Cod { get; set; }

        public long NumeroNota { get; set; }

        public DateTime? Data { get; set; }

        public int CodClientes { get; set; }

        public string Cliente { get; set; }
        
        public decimal? ValorNota { get; set; }

        public decimal? ValorAjuste { get; set; }

        public int? CodICMGuias { get; set; }

        public int? CodUsuarios { get; set; }
    }
}
