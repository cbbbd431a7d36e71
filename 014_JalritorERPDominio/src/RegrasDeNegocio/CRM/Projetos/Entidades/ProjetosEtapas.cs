/*
 * Editable project stage record with Edit flag, level, description, forecast date and optional
 * forecast minutes, tied to its project by code and entity.
 */
using System;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class ProjetosEtapas
    {
        public Boolean Edit { get; set; }
        public int Cod { get; set; }
        public string Nivel { get; set; }
        public string Descricao { get; set; }
        public DateTime DataPrevisao { get; set; }
        /// <summary>
        /// Stored in minutes, the same unit as Etapas.MinutosPrevistos in the stage read model.
        /// </summary>
        public int? MinutosPrevistos { get; set; }

        public crm_TAB_Projetos crm_TAB_Projetos { get; set; }
        public int CodProjetos { get; set; }
    }
}
