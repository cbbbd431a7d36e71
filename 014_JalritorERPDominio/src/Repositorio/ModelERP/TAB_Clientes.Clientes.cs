// Members of TAB_Clientes that the customer rules (RegrasDeNegocio/Clientes) read and write, written from
// those users; the map leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Clientes
    {
        /// <summary>
        /// The customer's general e-mails (TipoEmail.Geral of TAB_ClientesEmail), joined into one text.
        /// </summary>
        public string Email { get; set; }
    }
}
