/*
 * Holds one pre-listing: contract, card, diretoria and administrative codes, the company's name,
 * address and contact fields, and its objects.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Sigep.Entidades
{
    public class PreListagemPostagem
    {
        public int CodContratos { get; set; }
        public string NumeroCartaoPostagem { get; set; }
        public string NumeroContrato { get; set; }
        public int NumeroDiretoria { get; set; }
        public string CodigoAdministrativo { get; set; }
        public string RazaoSocialEmpresa { get; set; }
        public string EnderecoEmpresa { get; set; }
        public string NumeroEnderecoEmpresa { get; set; }
        public string BairroEmpresa { get; set; }
        public string CEPEmpresa { get; set; }
        public string CidadeEmpresa { get; set; }
        public string UFEmpresa { get; set; }
        public string TelefoneEmpresa { get; set; }
        public string EmailEmpresa { get; set; }
        /// <summary>
        /// The class sets no default, so this list stays null until it is assigned.
        /// </summary>
        public List<ObjetoPreListagemPostagem> listObjetoPreListagemPostagem { get; set; }
    }
}
