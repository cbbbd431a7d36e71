/*
 * Editable project member record: Edit flag, code, responsible user's code with a TAB_Contatos
 * reference, role and optional commission percentage, linked to its project by code and entity.
 */
using System;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class ProjetosMembros
    {
        public Boolean Edit { get; set; }
        public int Cod { get; set; }
        public int CodUsuariosResponsavel { get; set; }
        public TAB_Contatos TAB_Contatos { get; set; }
        public string Funcao { get; set; }
        public decimal? PercentualComissao { get; set; }

        public crm_TAB_Projetos crm_TAB_Projetos { get; set; }
        public int CodProjetos { get; set; }
    }
}
