/*
 * JSON shapes for a Santander slip request. BankSlips holds a Payer, and optionally a Discount
 * whose first tier is in DiscountOne. Amounts, percentages and day counts are strings, so the
 * caller controls their formatting.
 */
namespace Jalritor.Integracoes.Bancos.Santander.Model
{
    class BankSlips
    {
        public BankSlips()
        {
            // Preallocated so payer is never null when serialized, even if the caller does not
            // replace it.
            this.payer = new Payer();
        }

        public string environment { get; set; }
        public string nsuCode { get; set; }
        public string nsuDate { get; set; }
        public string covenantCode { get; set; }
        public string issueDate { get; set; }
        public string dueDate { get; set; }
        public string bankNumber { get; set; }
        public string clientNumber { get; set; }
        /// <summary>
        /// Expected as invariant "0.00" text, e.g. "1234.50".
        /// </summary>
        public string nominalValue { get; set; }
        public Payer payer { get; set; }
        public string documentKind { get; set; }
        public string paymentType { get; set; }
        /// <summary>
        /// Left null when there is no discount.
        /// </summary>
        public Discount discount { get; set; }
        public string finePercentage { get; set; }
        public string fineQuantityDays { get; set; }
        public string interestPercentage { get; set; }
        public string deductionValue { get; set; }
        public string protestType { get; set; }
        public string protestQuantityDays { get; set; }
    }

    class Payer
    {
        public string name { get; set; }
        public string documentType { get; set; }
        public string documentNumber { get; set; }
        public string address { get; set; }
        public string neighborhood { get; set; }
        public string city { get; set; }
        public string state { get; set; }
        public string zipCode { get; set; }
    }

    class Discount
    {
        public Discount()
        {
            // Preallocated, so a discount serializes with discountOne present even if only type is
            // set.
            this.discountOne = new DiscountOne();
        }

        public string type { get; set; }
        public DiscountOne discountOne { get; set; }
    }

    class DiscountOne
    {
        /// <summary>
        /// Unlike the other amounts, this is a decimal, so the serializer formats it.
        /// </summary>
        public decimal value { get; set; }
        public string limitDate { get; set; }
    }
}
