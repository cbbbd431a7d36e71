using Jalritor.NF_e;
using System;

namespace Jalritor.NF_e.Entidade
{
    /// <summary>
    /// Classe de Forma Pagamento.
    /// </summary>
    public class NFeFormaPagamento : IEntidade
    {
        /// <summary>
        /// DataVencimento is a non-nullable DateTime, so if it is never set it reads as
        /// DateTime.MinValue rather than as empty.
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// OBRIGATÓRIO
        /// </summary>
        public int FormaPagamento { get; set; }

        /// <summary>
        /// OBRIGATÓRIO
        /// </summary>
        public decimal Valor { get; set; }

    
        /// <summary>
        /// Formato AAAA-MM-DD, OBRIGATÓRIO
        /// </summary>
        public DateTime DataVencimento { get; set; }


        /// <summary>
        /// 1=Uma para cada item da Nota Fiscal;
        /// 2=Uma única operação para todo o documento fiscal.
        /// </summary>
        /// <remarks>VERSAO 3.10</remarks>
        public int Card_TipoIntegracao { get; set; }

        /// <summary>
        /// The Card_ fields are free strings with no checks here, and Card_TipoIntegracao defaults
        /// to 0, which is neither 1 nor 2.
        /// </summary>
        public string Card_Cnpj { get; set; }

        public string Card_Band { get; set; }

        public string Card_NumAutorizacao { get; set; }

        public bool PixDinamico { get; set; }

        public bool PixEstatico { get; set; }

        public string TxidPIX { get; set; }
    }
}
