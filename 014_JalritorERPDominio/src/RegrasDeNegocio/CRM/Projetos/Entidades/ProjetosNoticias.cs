/*
 * Editable project news record with Edit flag, the author's contact code and TAB_Contatos
 * reference, description, body text and creation time, linked to its project by code and entity.
 */
using System;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class ProjetosNoticias
    {
        public Boolean Edit { get; set; }
        public int Cod { get; set; }
        public int CodContatos { get; set; }
        public TAB_Contatos TAB_Contatos { get; set; }
        public string Descricao { get; set; }
        public string Texto { get; set; }
        public DateTime DataCriacao { get; set; }

        public crm_TAB_Projetos crm_TAB_Projetos { get; set; }
        public int CodProjetos { get; set; }
    }
}
