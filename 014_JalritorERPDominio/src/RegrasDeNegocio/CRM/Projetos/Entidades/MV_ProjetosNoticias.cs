/*
 * Read model of a project news post. UsuarioDataPostagem joins the author's name and the creation
 * date and time, formatted by FormatHelper.DataHora, into the "Postado por" caption.
 */
using System;
using Evvavex.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class MV_ProjetosNoticias
    {
        public int Cod { get; set; }
        public string UsuarioResponsavel { get; set; }
        public string Descricao { get; set; }
        public string Texto { get; set; }
        public DateTime DataCriacao { get; set; }
        public string UsuarioDataPostagem => string.Format("Postado por: {0} em {1}", UsuarioResponsavel, FormatHelper.DataHora(DataCriacao));
    }
}
