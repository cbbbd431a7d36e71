/*
 * XmlSerializer shape of the conciliation file. Each array property is a wrapper element of the
 * same name holding Transaction, Payment or Installment items. Amounts and dates stay strings and
 * are parsed by BuscarDados.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.ConciliadorasCartoes.Stone.Model
{
    public class Conciliation
    {

        [System.Xml.Serialization.XmlArrayItemAttribute("Transaction", IsNullable = false)]
        public FinancialTransactions1[] FinancialTransactions { get; set; }

        [System.Xml.Serialization.XmlArrayItemAttribute("Transaction", IsNullable = false)]
        public FinancialTransactionsAccounts1[] FinancialTransactionsAccounts { get; set; }

        [System.Xml.Serialization.XmlArrayItemAttribute("Payment", IsNullable = false)]
        public Payments1[] Payments { get; set; }

        public Header1 Header { get; set; }


        public class Header1
        {

            public int StoneCode { get; set; }
        }

        /// <summary>
        /// Card sale entry: AccountType decides debit or credit, and AuthorizationDateTime is read
        /// as yyyyMMddHHmmss.
        /// </summary>
        public class FinancialTransactions1
        {
            public string AccountType { get; set; }
            /// Id da transação
            public string IssuerAuthorizationCode { get; set; }
            public string AcquirerTransactionKey { get; set; }
            public int NumberOfInstallments { get; set; }
            public string AuthorizationDateTime { get; set; }
            [System.Xml.Serialization.XmlArrayItemAttribute("Installment")]
            public Installments1[] Installments { get; set; }

            public class Installments1
            {
                public int InstallmentNumber { get; set; }
                public string GrossAmount { get; set; }
                public string NetAmount { get; set; }
            }
        }

        /// <summary>
        /// Payout entry whose installments point to a Payments1 entry through PaymentId.
        /// </summary>
        public class FinancialTransactionsAccounts1
        {
            public string AcquirerTransactionKey { get; set; }
            public string AuthorizationDateTime { get; set; }

            [System.Xml.Serialization.XmlArrayItemAttribute("Installment")]
            public Installments2[] Installments { get; set; }

            public class Installments2
            {
                public int InstallmentNumber { get; set; }
                public string GrossAmount { get; set; }
                public string NetAmount { get; set; }
                /// <summary>
                /// Parsed as yyyyMMdd; PaymentId below is matched against Payments1.Id to find the
                /// receiving bank account.
                /// </summary>
                public string PaymentDate { get; set; }
                public long PaymentId { get; set; }

            }
        }

        /// <summary>
        /// Payment whose Id is the key that payout installments refer to.
        /// </summary>
        public class Payments1
        {

            public FavoredBankAccount1 FavoredBankAccount { get; set; }
            public long Id { get; set; }
        }

        /// <summary>
        /// Receiving account: BankCode and BankAccountNumber are turned into text for
        /// PagamentoStone, and BankBranch is copied as is.
        /// </summary>
        public class FavoredBankAccount1
        {
            public int BankCode { get; set; }
            public string BankBranch { get; set; }
            public long BankAccountNumber { get; set; }
        }
    }
}
