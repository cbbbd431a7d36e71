/*
 * Models the JSON shape of an expense listing: Expenses holds a list of Data entries, and each
 * included relation (user, expense type, cost center, payment method) keeps its payload as an
 * untyped data object. A non-serialized dados property parses that object again on every read into
 * a small typed class through TryDeserialize, so a malformed or missing payload yields null
 * instead of an exception.
 */
using Evvavex.Serialization.Json;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.VExpenses.Model
{
    class Expenses
    {
        public Expenses()
        {
            // Starts with an empty list, so a freshly built instance never holds a null list.
            data = new List<Data>();
        }

        public List<Data> data { get; set; }

        /// <summary>
        /// Swallows any deserialization failure and returns default(T), which is null for the
        /// reference types used here.
        /// </summary>
        public static T TryDeserialize<T>(object dados)
        {
            try
            {
                return JsonHelper.DeserializeObject<T>(dados);
            }
            catch
            {
                return default(T);
            }
        }
    }

    class Data
    {
        public int? id { get; set; }
        public int? payment_method_id { get; set; }    
        public DateTime? date { get; set; }
        public decimal? value { get; set; }
        public string title { get; set; }
        public string observation { get; set; }
        public string reicept_url { get; set; }
        public User user { get; set; }
        public ExpenseType expense_type { get; set; }
        public CostsCenter costs_center { get; set; }
        public PaymentMethod payment_method { get; set; }
    }

    class User
    {
        public object data { get; set; }
        /// <summary>
        /// Excluded from serialization and computed on each read, so repeated reads parse the
        /// payload again.
        /// </summary>
        [JsonIgnore]
        public UserData dados { get => Expenses.TryDeserialize<UserData>(data); }
    }

    class PaymentMethod
    {
        public object data { get; set; }
        [JsonIgnore]
        public PaymentMethodData dados { get => Expenses.TryDeserialize<PaymentMethodData>(data); }
    }

    class ExpenseType
    {
        public object data { get; set; }
        [JsonIgnore]
        public ExpenseTypeData dados { get => Expenses.TryDeserialize<ExpenseTypeData>(data); }
    }

    class CostsCenter
    {
        public object data { get; set; }
        [JsonIgnore]
        public CostsCenterData dados { get => Expenses.TryDeserialize<CostsCenterData>(data); }
    }

    class UserData
    {
        public string integration_id { get; set; }
    }

    class ExpenseTypeData
    {
        public string integration_id { get; set; }
    }

    class CostsCenterData
    {
        public string integration_id { get; set; }
    }

    class PaymentMethodData
    {
        public int id { get; set; }
        public string description { get; set; }
    }

    public class FormaPagamento
    {
        public int? id { get; set; }
        public string description { get; set; }
    }
}
