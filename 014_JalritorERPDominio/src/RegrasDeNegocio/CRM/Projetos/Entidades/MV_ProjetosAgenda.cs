/*
 * Read model of a project agenda entry: the responsible person, a description, the start time, and
 * an optional end time that is null when none is set.
 */
using System;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class MV_ProjetosAgenda
    {
        public int Cod { get; set; }
        public string Responsavel { get; set; }
        public string Descricao { get; set; }
        public DateTime DataHoraInicio { get; set; }
        public DateTime? DataHoraFim { get; set; }
    }
}
