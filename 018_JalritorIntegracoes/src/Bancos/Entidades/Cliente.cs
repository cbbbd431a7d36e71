/*
 * Holds a customer's identification, address and contact values as mutable auto-properties with no
 * logic. CPF and CNPJ are separate strings beside the TipoPessoa enum, and nothing links them;
 * EnderecoNumero is an int, so it cannot hold a non-numeric house number.
 */
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using System;

namespace Jalritor.Integracoes.Bancos.Entidades
{
    public class Cliente
    {
        public Int32 Cod { get; set; }
        public string Nome { get; set; }        
        public string NomeFantasia { get; set; }
        public TipoDePessoa TipoPessoa { get; set; }
        public string CPF { get; set; }
        public string CNPJ { get; set; }
        public string CEP { get; set; }
        public string Bairro { get; set; }
        public string Endereco { get; set; }
        public int EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string Cidade { get; set; }
        public string UF { get; set; }
        public string Telefone { get; set; }
        public string Email { get; set; }
    }
}
