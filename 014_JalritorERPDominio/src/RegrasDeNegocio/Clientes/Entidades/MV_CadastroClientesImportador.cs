using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades
{
    /// <summary>
    /// A customer already registered (or read earlier in the same file), as the importer checks
    /// duplicate documents and e-mails against it.
    /// </summary>
    public class MV_CadastroClientesImportador
    {
        public int Cod { get; set; }
        /// <summary>
        /// The CNPJ of a company or the CPF of a person.
        /// </summary>
        public string Documento { get; set; }
        public List<string> emails { get; set; } = new List<string>();
    }
}
