/*
 * File attached to a Produto: its name, an optional date and the raw bytes.
 */
using System;

namespace Jalritor.Util.AppPortal.Agrotoxico.Entidades
{
    public class ProdutoFichaEmergencia
    {
        public string NomeArquivo { get; set; }
        public DateTime? DataArquivo { get; set; }
        public byte[] Arquivo { get; set; }
    }
}
