/*
 * Plain read model for one stored invoice attachment, carrying its key, description, uploader name
 * and key, file reference, icon, date, invoice key and origin; it has no behaviour of its own.
 */
using Jalritor.Util;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasArquivos.Entidades
{
    public class MV_NotasArquivosConsulta
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string Usuario { get; set; }
        public string Arquivo { get; set; }
        public string Icone { get; set; }
        public DateTime Data { get; set; }
        public int CodUsuario { get; set; }
        public int? CodNota { get; set; }
        public Repositorio.ModelERP.OrigemArquivosNotas Origem { get; set; }
    }
}
