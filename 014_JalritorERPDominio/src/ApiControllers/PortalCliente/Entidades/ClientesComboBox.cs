/*
 * ClientesComboBox holds a list of Clientes rows and a separate total count, which need not match
 * the list's length. Each row holds a client's identity, tax documents, email and location.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    class ClientesComboBox
    {
        public List<Clientes> Clientes { get; set; }
        public int TotalRegistros { get; set; }
    }

    class Clientes
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string CPF { get; set; }
        public string CNPJ { get; set; }
        /// <summary>
        /// Nullable, so a client can leave the person type unset; this class does not fix what true
        /// or false means.
        /// </summary>
        public bool? TipoPessoa { get; set; }
        public string Email { get; set; }
        public string NomeFantasia { get; set; }
        public string Cidade { get; set; }
        public string UF { get; set; }        
    }
}
