/*
 * Data carriers for activity files. ArquivosAtividades brings uploaded files for an activity or a
 * user, ArquivosIntegracaoCRM brings one file as Base64 text or raw bytes, and
 * MV_ArquivosAtividades is one row of the file list.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Arquivos.Entidades
{
    public class ArquivosAtividades
    {
        public int? CodAtividade { get; set; }
        public int? CodUsuarios { get; set; }
        public List<ArquivosHelper.Arquivo> Arquivos { get; set; }
    }

    public class ArquivosIntegracaoCRM
    {
        public int CodAtividades { get; set; }
        /// <summary>
        /// When this is blank or whitespace, the save uses Bytes instead.
        /// </summary>
        public string Bytes64 { get; set; }
        public byte[] Bytes { get; set; }
        public string NomeArquivo { get; set; }
    }

    public class MV_ArquivosAtividades
    {
        public int Cod { get; set; }
        public int CodUsuarios { get; set; }
        public int CodAtividades { get; set; }
        public string Descricao { get; set; }
        public string Icone { get; set; }
    }
}
