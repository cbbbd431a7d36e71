/*
 * Holds the content of a remote release message: a title, the seller, the clients, the product
 * lines, and a set of values that are all kept as strings.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.SenhasLiberacao.Entidades
{
    public class MV_SenhaLiberacaoRemotaMensagem
    {
        /// <summary>
        /// Produtos is created here and Clientes by its property initializer, so both start empty
        /// and can be enumerated without null checks unless a caller replaces them.
        /// </summary>
        public MV_SenhaLiberacaoRemotaMensagem()
        {
            Produtos = new List<MV_SenhaLiberacaoRemotaProdutos>();
        }
        public string Titulo { get; set; }

        public int CodVendedores { get; set; }
        public string Vendedor { get; set; }

        /// <summary>
        /// Keyed by an int code; calling Add with a key that is already present throws, while
        /// assigning through the indexer overwrites the earlier text.
        /// </summary>
        public Dictionary<int, string> Clientes { get; set; } = new Dictionary<int, string>();
        
        public List<MV_SenhaLiberacaoRemotaProdutos> Produtos { get; set; }

        public string Quantidade { get; set; }
        public string ValorUnitario { get; set; }
        public string Observacao { get; set; }
        public string PrecoMinimo { get; set; }
        public string Valor { get; set; }
        public string ValorAtraso { get; set; }
        public string SaldoLimite { get; set; }
        public string ValorDesconto { get; set; }
        public string NumeroDocumento { get; set; }
        public string DataEmissao { get; set; }
        public string Motivo { get; set; }
        public int CodNaturezasOperacoes { get; set; }
        public string Natureza { get; set; }
        public int CodEmpresas { get; set; }
        public string Empresa { get; set; }
    }
}
