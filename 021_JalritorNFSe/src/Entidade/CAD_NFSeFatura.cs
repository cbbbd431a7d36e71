using System;
using Jalritor.NFS_e.Util;

namespace Jalritor.NFS_e.Entidade
{
    /// <summary>
    /// One instalment of the invoice's payment: its order, due date, value, payment type
    /// (4 and 5 are credit and debit card) and card type (0 is debit).
    /// </summary>
    public class CAD_NFSeFatura : IEntidade
    {
        public virtual Int32 Id { get; set; }
        public virtual int Sequencia { get; set; }
        public virtual DateTime Data { get; set; }
        public virtual decimal Valor { get; set; }
        public virtual int TipoFormaPagamento { get; set; }
        public virtual int TipoCartao { get; set; }
        /// <summary>The down payment (paid at sight), which the DANFSe prints apart from the dated installments.</summary>
        public virtual bool Entrada { get; set; }
    }
}
