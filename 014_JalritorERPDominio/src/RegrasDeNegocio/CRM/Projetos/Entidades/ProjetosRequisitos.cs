/*
 * Editable project requirement record with Edit flag, description, text and a priority from
 * crm_TAB_ProjetosRequisitos.Prioridades, linked to its project by code and entity.
 */
using System;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class ProjetosRequisitos
    {
        public Boolean Edit { get; set; }
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public crm_TAB_ProjetosRequisitos.Prioridades Prioridade { get; set; }
        public string Texto { get; set; }

        public crm_TAB_Projetos crm_TAB_Projetos { get; set; }
        public int CodProjetos { get; set; }
    }
}
