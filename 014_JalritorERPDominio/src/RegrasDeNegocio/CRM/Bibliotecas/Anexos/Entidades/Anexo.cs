/*
 * Input for saving attachments: the target content item, whose loaded entity is optional while its
 * code is always used for the new rows, plus the posted files with their descriptions.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using System;
using System.Collections.Generic;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Anexos.Entidades
{
    public class Anexo
    {
        #region Propriedades

        public crm_TAB_BibliotecaConteudo crm_TAB_BibliotecaConteudo { get; set; }
        public Int32 CodBibliotecaConteudo { get; set; }
        public List<ArquivosHelper.Arquivo> Arquivos { get; set; }

        #endregion
    }
}
