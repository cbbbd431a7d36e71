/*
 * Plain classes whose property names match the JSON the store API uses for payment methods, order
 * statuses, categories, authentication and errors. Variante.cs deserializes error bodies into
 * Erro.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.TrayCommerce.Model
{
    public class PaymentMethodsRoot
    {
        public PaymentMethods1 PaymentMethods { get; set; }
    }
    public class PaymentMethods1
    {
        public Credit[] credit { get; set; }
        public PaymentOrder[] order { get; set; }
    }

    public class Credit
    {
        public string id { get; set; }
        public string display_name { get; set; }
        public string operator_name { get; set; }
    }

    public class PaymentOrder
    {
        public string id { get; set; }
        public string display_name { get; set; }
        public string operator_name { get; set; }
    }
    public class Status
    {
        /// <summary>
        /// The list starts empty rather than null, so code reading OrderStatuses can iterate it
        /// even when none were deserialized.
        /// </summary>
        public Status()
        {
            this.OrderStatuses = new List<OrderStatuses>();
        }
        public StatusPaging paging { get; set; }
        public List<OrderStatuses> OrderStatuses { get; set; }
    }
    public class StatusPaging
    {
        public int total { get; set; }
        public int page { get; set; }
        public int offset { get; set; }
        public int limit { get; set; }
    }
    public class OrderStatuses
    {
        public OrderStatus OrderStatus { get; set; }
    }
    public class OrderStatus
    {
        public string status { get; set; }
        public string id { get; set; }
    }


    public class Categories
    {
        public Categories()
        {
            this.Category = new List<CategoryItem>();
        }
        public List<CategoryItem> Category { get; set; }
    }

    public class CategoryItem
    {
        public CategoryItem()
        {
            this.category = new Category();
        }
        /// <summary>
        /// Each category sits inside a wrapper object, and its children list repeats that wrapping.
        /// This gives a tree of any depth.
        /// </summary>
        public Category category { get; set; }
    }

    public class Category
    {
        public Category()
        {
            children = new List<children>();
        }
        public int id { get; set; }
        /// <summary>
        /// Nullable, so a category with no parent id deserializes as null rather than 0.
        /// </summary>
        public int? parent_id { get; set; }
        public string name { get; set; }
        public List<children> children { get; set; }
    }

    public class children
    {
        public Category Category { get; set; }
    }

    public class Auth
    {
        public int code { get; set; }
        public string message { get; set; }
        public string access_token { get; set; }
        public string refresh_token { get; set; }
        public string date_expiration_access_token { get; set; }
        public string date_expiration_refresh_token { get; set; }
        public string date_activated { get; set; }
        public string api_host { get; set; }
        public string store_id { get; set; }
    }

    public class Erro
    {
        public int code { get; set; }
        public string url { get; set; }
        public string name { get; set; }
        /// <summary>
        /// Declared as object because its shape varies. Variante reads it only through
        /// ToString().Contains for "Invalid parameter id.".
        /// </summary>
        public object causes { get; set; }
    }
}
