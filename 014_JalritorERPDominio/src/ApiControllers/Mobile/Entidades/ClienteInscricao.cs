/*
 * Carries one state registration of a customer to the mobile app as plain settable properties,
 * tied to the customer by CodCliente.
 */
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A customer's state registration (rural producer inscription) as the mobile app reads it.
    /// </summary>
    public class ClienteInscricao
    {
        public int Cod { get; set; }
        public string Bairro { get; set; }
        public string CEP { get; set; }
        public int CodCidade { get; set; }
        public int CodCliente { get; set; }
        public int CodFuncionario { get; set; }
        public string Descricao { get; set; }
        /// <summary>
        /// These address fields belong to the registration itself, apart from the address on
        /// Cliente.
        /// </summary>
        public string Endereco { get; set; }
        public string EnderecoComplemento { get; set; }
        public string EnderecoNumero { get; set; }
        public string Inscricao { get; set; }
        /// <summary>
        /// IsInativo flags the registration as inactive without removing it.
        /// </summary>
        public bool IsInativo { get; set; }
        public string LiminarFunrural { get; set; }
        public string NumeroCAEPF { get; set; }
        public string Pomar { get; set; }
        public int TipoFunrural { get; set; }
    }
}
