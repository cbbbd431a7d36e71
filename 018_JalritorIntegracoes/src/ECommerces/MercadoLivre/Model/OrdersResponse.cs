/*
 * One page of an order search. Each Result summarizes an order with its id, date, buyer nickname,
 * paid amount, status and payment ids, and paging reuses the Paging type that ProductsResponse
 * also uses.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class OrdersResponse
    {
        public List<Result> results { get; set; }
        public Paging paging { get; set; }
    }

    internal class Result
    {
        public long id { get; set; }
        public DateTime date_created { get; set; }
        public Buyer buyer { get; set; }
        public decimal paid_amount { get; set; }
        public string status { get; set; }
        public List<Payments> payments { get; set; }
    }

    internal class Payments
    {
        public string id { get; set; }
    }

    internal class Buyer
    {
        public string nickname { get; set; }
    }
}
