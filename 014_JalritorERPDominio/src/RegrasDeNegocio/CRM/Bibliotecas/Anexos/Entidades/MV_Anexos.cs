/*
 * Row of the attachment listing: key, description, stored file name, and icon markup filled after
 * the query.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Anexos.Entidades
{
    public class MV_Anexos
    {
        #region Propriedades

        public Int32 Cod { get; set; }
        public String Descricao { get; set; }
        public String Arquivo { get; set; }
        public String Icone { get; set; }

        #endregion
    }
}
