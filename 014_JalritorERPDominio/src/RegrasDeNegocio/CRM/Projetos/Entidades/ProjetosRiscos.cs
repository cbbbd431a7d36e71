/*
 * Editable project risk record holding an Edit flag, a description and the overcome flag. It has
 * two references, each given as both code and entity: the owning project and the risk type.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class ProjetosRiscos
    {
        public Boolean Edit { get; set; }
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public bool RiscoSuperado { get; set; }

        public crm_TAB_Projetos crm_TAB_Projetos { get; set; }
        public int CodProjetos { get; set; }

        public crm_TAB_ProjetosRiscosTipos crm_TAB_ProjetosRiscosTipos { get; set; }
        public int CodProjetosRiscosTipos { get; set; }

    }
}
