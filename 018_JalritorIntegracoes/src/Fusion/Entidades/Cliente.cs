/*
 * Customer data attached to an Entrega. MontaJsonPedidosExpedicoes copies it into the cliente
 * block of the Fusion payload.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Fusion.Entidades
{
    public class Cliente
    {
        #region "Construtor"
        /// <summary>
        /// The lists start out empty rather than null, because MontaJsonPedidosExpedicoes reads
        /// Email.Count and Telefone.Count without any null check. Only the first three items of
        /// each list are sent, so a fourth email or phone is dropped.
        /// </summary>
        public Cliente()
        {
            Email = new List<string>();
            Telefone = new List<string>();
        }
        #endregion "Construtor"

        #region "Propriedades"
        public int Cod { get; set; }
        public string RazaoSocial { get; set; }
        public string NomeFantasia { get; set; }
        public string CPFCNPJ { get; set; }
        public string Endereco { get; set; }
        public string Bairro { get; set; }
        public string EnderecoNumero { get; set; }
        public string UF { get; set; }
        public string Cidade { get; set; }
        public string CEP { get; set; }
        public List<String> Email { get; set; }
        public List<String> Telefone { get; set; }
        public DateTime? DataCadastro { get; set; }
        public int CodEmpresas { get; set; }
        public int CodRotas { get; set; }
        public string Rota { get; set; }
        public string PontoReferencia { get; set; }



        #endregion "Propriedades"

    }
}
