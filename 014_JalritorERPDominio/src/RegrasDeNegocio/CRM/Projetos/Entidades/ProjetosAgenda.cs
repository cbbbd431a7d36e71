/*
 * Editable project agenda entry: an Edit flag, its code, the owning project's code and entity, a
 * description, the responsible user's code, a start time, an optional end time and a TAB_Contatos
 * reference.
 */
using System;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class ProjetosAgenda
    {
        public Boolean Edit { get; set; }
        public int Cod { get; set; }
        public int CodProjetos { get; set; }
        public string Descricao { get; set; }
        public int CodUsuariosResponsavel { get; set; }
        public DateTime DataHoraInicio { get; set; }
        /// <summary>
        /// Null when the entry has no end time.
        /// </summary>
        public DateTime? DataHoraFim { get; set; }

        public crm_TAB_Projetos crm_TAB_Projetos { get; set; }
        public TAB_Contatos TAB_Contatos { get; set; }
    }
}
