/*
 * Holds a client's registration, contact, address and PulsarPay integration data. The constructor
 * creates DadosBancarios, so a new instance starts with non-null bank data, which
 * RealizarTransferencia reads field by field without a null check.
 */
using System;

namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    public class Cliente
    {
        public Cliente()
        {
            DadosBancarios = new DadosBancarios();
        }
        public int Cod { get; set; }
        public string Nome { get; set; }
        /// <summary>
        /// Decides which document a transfer sends: RealizarTransferencia uses CPF for Fisica and
        /// CNPJ for any other value.
        /// </summary>
        public TipoDePessoa TipoPessoa { get; set; }
        public string CPF { get; set; }
        public string CNPJ { get; set; }
        public DateTime DataNascimento { get; set; }
        public DateTime DataUltimaAlteracao { get; set; }
        public DateTime DataUltimaIntegracaoPulsarPay { get; set; }
        public string Email { get; set; }
        public string Telefone { get; set; }
        public string CEP { get; set; }
        public string Bairro { get; set; }
        public string Endereco { get; set; }
        public int EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public int CodigoIBGE { get; set; }
        public int CodigoClientePulsarPay { get; set; }
        public int CodClientesEmpresasPulsarPay { get; set; }
        public bool Edit { get; set; }
        public bool Integrado { get; set; }
        public DadosBancarios DadosBancarios { get; set; }
    }
}
