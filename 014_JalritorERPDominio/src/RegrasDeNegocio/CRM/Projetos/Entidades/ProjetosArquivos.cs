/*
 * Groups the files of one project: its code, the project entity, and a list of Arquivo items from
 * ArquivosHelper, which is imported with using static.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using static Jalritor.Util.UI.ArquivosHelper;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class ProjetosArquivos
    {
        public int CodProjetos { get; set; }
        public crm_TAB_Projetos crm_TAB_Projetos { get; set; }
        public List<Arquivo> Arquivos { get; set; }
    }
}
