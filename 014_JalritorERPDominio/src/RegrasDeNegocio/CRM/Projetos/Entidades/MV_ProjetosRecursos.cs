/*
 * Project resource entry holding an Edit flag, the owning project's code and entity, and the
 * resource's own code and description.
 */
using System;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class MV_ProjetosRecursos
    {
        public Boolean Edit { get; set; }
        public int CodProjetos { get; set; }
        public crm_TAB_Projetos crm_TAB_Projetos { get; set; }
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
