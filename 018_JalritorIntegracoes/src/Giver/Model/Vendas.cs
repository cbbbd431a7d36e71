/*
 * Shape of the order batch that Metodos.Vendas serializes. Each Order nests a customer, an
 * employee, items and payments, and the lower-case property names match the JSON field names used
 * by the API. Fields that Metodos.Vendas leaves null are dropped when serialized.
 */
using System.Collections.Generic;

// Com base nessa documentação:
// https://giveroiv2store.docs.apiary.io/#reference/pedidos

namespace Jalritor.Integracoes.Giver.Model
{
    internal class Payment
    {
        public string code { get; set; }
        public string name { get; set; }
        /// <summary>
        /// Integer amount from the two-decimal digit conversion, so 12.34 is sent as 1234.
        /// </summary>
        public int value { get; set; }
    }

    internal class Item
    {
        public string sku { get; set; }
        public string name { get; set; }
        public string supplierreference { get; set; }
        public string brandname { get; set; }
        /// <summary>
        /// Metodos.Vendas never sets seasonname, category2, category3, size or color, so they stay
        /// null and are omitted from the JSON.
        /// </summary>
        public string seasonname { get; set; }
        public string category1 { get; set; }
        public string category2 { get; set; }
        public string category3 { get; set; }
        public string size { get; set; }
        public string color { get; set; }
        public string unit { get; set; }
        /// <summary>
        /// Filled from QuantidadeIntegracao, which is an int, so only whole values reach this
        /// field.
        /// </summary>
        public decimal quantity { get; set; }
        public int price { get; set; }
        public int price_paid { get; set; }
        public string identifier { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
    }

    internal class Employee
    {
        public string name { get; set; }
        public string store_id { get; set; }
        public string original_id { get; set; }
        /// <summary>
        /// The employee address fields are never set and are omitted when serialized.
        /// </summary>
        public string street { get; set; }
        public string complement { get; set; }
        public string city { get; set; }
        public string uf { get; set; }
        public string zipcode { get; set; }
        public int is_active { get; set; }
    }

    internal class Customer
    {
        public string name { get; set; }
        public string nickname { get; set; }
        public string cpf { get; set; }
        public string email { get; set; }
        public string phone { get; set; }
        public string mobile { get; set; }
        public string gender { get; set; }
        public string birthday { get; set; }
        public string street { get; set; }
        public string number { get; set; }
        public string complement { get; set; }
        public string neighborhood { get; set; }
        public string city { get; set; }
        public string uf { get; set; }
        public string zipcode { get; set; }
        public string store_id { get; set; }
        public string registered_at { get; set; }
        /// <summary>
        /// cod do cliente
        /// </summary>
        public string original_id { get; set; }
        /// <summary>
        /// CPF
        /// </summary>
        public string identifier { get; set; }
    }

    internal class Order
    {
        /// <summary>
        /// Starts with empty nested objects; Metodos.Vendas replaces all four.
        /// </summary>
        public Order()
        {
            customer = new Customer();
            employee = new Employee();
            items = new List<Item>();
            payments = new List<Payment>();
        }

        public string order_id { get; set; }
        public string identifier { get; set; }
        public string store_id { get; set; }
        public string order_date { get; set; }
        /// <summary>
        /// total_amount and product_return use the same integer form, and for a devolution only
        /// product_return carries the value. total_exclusion and total_debit are always sent as 0.
        /// </summary>
        public int total_amount { get; set; }
        public int product_return { get; set; }
        public int total_exclusion { get; set; }
        public int total_debit { get; set; }
        public int status_id { get; set; }
        public Customer customer { get; set; }
        public Employee employee { get; set; }
        public List<Item> items { get; set; }
        public List<Payment> payments { get; set; }
    }
}
