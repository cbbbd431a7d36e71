using Jalritor.Boleto;
using System;
using System.Collections.Generic;
using System.Data.Common;

namespace Jalritor.Boleto.Pagamento.Entidades
{
    using Jalritor.Boleto.Pagamento.UtilPagamento;
    using System;

    /// <summary>
    /// Retorno bancário
    /// </summary>
    [Serializable]
    public class Retorno
    {
        /// <summary>
        /// One bank return entry for a bill, with its status and its paid value.
        /// </summary>
        public TipoRetorno TipoRetorno { get; set; }
        /// <summary>
        /// Maps return type codes to their descriptions.
        /// </summary>
        public Dictionary<String, String> TiposRetornosDescricoes { get; set; }
        public String Numero { get; set; }
        public String NomeArquivo { get; set; }
        public int NumeroBancoArquivo { get; set; }

        /// <summary>
        /// Fornecedor do Título
        /// </summary>
        public string Fornecedor { get; set; }

        /// <summary>
        /// Código de Barras do Título
        /// </summary>
        public string CodigoBarras { get; set; }

        /// <summary>
        /// Código do Banco
        /// </summary>
        public int CodBancos { get; set; }

        /// <summary>
        /// Nome do Banco
        /// </summary>
        public string Banco { get; set; }

        /// <summary>
        /// Código de situação do Título
        /// </summary>
        public int CodFinanceiroTitulos { get; set; }

        /// <summary>
        /// Occurrence reason code reported by the bank.
        /// </summary>
        public string OcorrenciaCodigoMotivo { get; set; }

        /// <summary>
        /// Data de Vencimento do Título
        /// </summary>
        public DateTime DataVencimento { get; set; }

        /// <summary>
        /// Data da Ocorrência da Remessa / Pagamento
        /// </summary>
        public DateTime? DataOcorrencia { get; set; }

        /// <summary>
        /// Data de Pagamento do Título
        /// </summary>
        public DateTime DataPagamento { get; set; }

        /// <summary>
        /// Identificador
        /// </summary>
        public Guid IDGuid { get; set; }

        /// <summary>
        /// Valor do Título
        /// </summary>
        public decimal ValorTitulo { get; set; }

        /// <summary>
        /// Valor Pago
        /// </summary>
        public decimal ValorPago { get; set; }

    }
}
