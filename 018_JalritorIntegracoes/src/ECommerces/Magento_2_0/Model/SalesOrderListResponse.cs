/*
 * Maps the XML reply of a sales order list call onto nested classes, so that an XmlSerializer
 * built for Envelope can read it in one pass. Reading walks from Envelope to Body, then to
 * salesOrderListResponse and result, and finally turns each repeated item element into an Item.
 * The types share no state and have no behaviour; they only carry the element names the serializer
 * matches. Nearly every field is kept as raw text, so numbers, dates and flags from the reply must
 * be parsed by whoever reads them.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
	/// <summary>
	/// Groups the element classes; it has no members of its own and is not mapped to any element.
	/// </summary>
	public class SalesOrderListResponse
	{

		/// <summary>
		/// One order from the list. This XmlRoot applies only when Item itself is the type given to
		/// the serializer; when Item is reached through Result, the element name comes from the
		/// XmlElement attribute on the list.
		/// </summary>
		[XmlRoot(ElementName = "item")]
		public class Item
		{
			/// <summary>
			/// Each property maps one child element by exact, case-sensitive name. An element
			/// absent from the reply leaves a string property null. A child element with no
			/// matching property is skipped by the serializer rather than failing the read.
			/// </summary>
			[XmlElement(ElementName = "increment_id")]
			public string Increment_id { get; set; }
			[XmlElement(ElementName = "store_id")]
			public string Store_id { get; set; }
			[XmlElement(ElementName = "created_at")]
			public string Created_at { get; set; }
			[XmlElement(ElementName = "updated_at")]
			public string Updated_at { get; set; }
			[XmlElement(ElementName = "customer_id")]
			public string Customer_id { get; set; }
			[XmlElement(ElementName = "tax_amount")]
			public string Tax_amount { get; set; }
			[XmlElement(ElementName = "shipping_amount")]
			public string Shipping_amount { get; set; }
			[XmlElement(ElementName = "discount_amount")]
			public string Discount_amount { get; set; }
			[XmlElement(ElementName = "subtotal")]
			public string Subtotal { get; set; }
			/// <summary>
			/// Unlike the other amounts, this is parsed to decimal using the invariant XML number
			/// format, so "150.90" becomes 150.90 whatever the machine culture. An empty or
			/// non-numeric element makes the whole deserialization throw, and a missing element
			/// leaves the value at 0.
			/// </summary>
			[XmlElement(ElementName = "grand_total")]
			public decimal Grand_total { get; set; }
			[XmlElement(ElementName = "total_qty_ordered")]
			public string Total_qty_ordered { get; set; }
			[XmlElement(ElementName = "base_tax_amount")]
			public string Base_tax_amount { get; set; }
			[XmlElement(ElementName = "base_shipping_amount")]
			public string Base_shipping_amount { get; set; }
			[XmlElement(ElementName = "base_discount_amount")]
			public string Base_discount_amount { get; set; }
			[XmlElement(ElementName = "base_subtotal")]
			public string Base_subtotal { get; set; }
			[XmlElement(ElementName = "base_grand_total")]
			public string Base_grand_total { get; set; }
			[XmlElement(ElementName = "billing_address_id")]
			public string Billing_address_id { get; set; }
			[XmlElement(ElementName = "billing_firstname")]
			public string Billing_firstname { get; set; }
			[XmlElement(ElementName = "billing_lastname")]
			public string Billing_lastname { get; set; }
			[XmlElement(ElementName = "shipping_address_id")]
			public string Shipping_address_id { get; set; }
			[XmlElement(ElementName = "shipping_firstname")]
			public string Shipping_firstname { get; set; }
			[XmlElement(ElementName = "shipping_lastname")]
			public string Shipping_lastname { get; set; }
			[XmlElement(ElementName = "billing_name")]
			public string Billing_name { get; set; }
			[XmlElement(ElementName = "shipping_name")]
			public string Shipping_name { get; set; }
			[XmlElement(ElementName = "store_to_base_rate")]
			public string Store_to_base_rate { get; set; }
			[XmlElement(ElementName = "store_to_order_rate")]
			public string Store_to_order_rate { get; set; }
			[XmlElement(ElementName = "base_to_global_rate")]
			public string Base_to_global_rate { get; set; }
			[XmlElement(ElementName = "base_to_order_rate")]
			public string Base_to_order_rate { get; set; }
			[XmlElement(ElementName = "weight")]
			public string Weight { get; set; }
			[XmlElement(ElementName = "store_name")]
			public string Store_name { get; set; }
			[XmlElement(ElementName = "remote_ip")]
			public string Remote_ip { get; set; }
			[XmlElement(ElementName = "status")]
			public string Status { get; set; }
			[XmlElement(ElementName = "state")]
			public string State { get; set; }
			[XmlElement(ElementName = "applied_rule_ids")]
			public string Applied_rule_ids { get; set; }
			[XmlElement(ElementName = "global_currency_code")]
			public string Global_currency_code { get; set; }
			[XmlElement(ElementName = "base_currency_code")]
			public string Base_currency_code { get; set; }
			[XmlElement(ElementName = "store_currency_code")]
			public string Store_currency_code { get; set; }
			[XmlElement(ElementName = "order_currency_code")]
			public string Order_currency_code { get; set; }
			[XmlElement(ElementName = "shipping_method")]
			public string Shipping_method { get; set; }
			[XmlElement(ElementName = "shipping_description")]
			public string Shipping_description { get; set; }
			[XmlElement(ElementName = "customer_email")]
			public string Customer_email { get; set; }
			[XmlElement(ElementName = "customer_firstname")]
			public string Customer_firstname { get; set; }
			[XmlElement(ElementName = "customer_lastname")]
			public string Customer_lastname { get; set; }
			[XmlElement(ElementName = "quote_id")]
			public string Quote_id { get; set; }
			[XmlElement(ElementName = "is_virtual")]
			public string Is_virtual { get; set; }
			[XmlElement(ElementName = "customer_group_id")]
			public string Customer_group_id { get; set; }
			[XmlElement(ElementName = "customer_note_notify")]
			public string Customer_note_notify { get; set; }
			[XmlElement(ElementName = "customer_is_guest")]
			public string Customer_is_guest { get; set; }
			[XmlElement(ElementName = "email_sent")]
			public string Email_sent { get; set; }
			/// <summary>
			/// Parsed as an int, so a missing element yields 0, while a value that is empty,
			/// fractional or larger than Int32 makes deserialization of the whole envelope fail.
			/// </summary>
			[XmlElement(ElementName = "order_id")]
			public int Order_id { get; set; }
			[XmlElement(ElementName = "protect_code")]
			public string Protect_code { get; set; }
			[XmlElement(ElementName = "base_shipping_tax_amount")]
			public string Base_shipping_tax_amount { get; set; }
			[XmlElement(ElementName = "shipping_tax_amount")]
			public string Shipping_tax_amount { get; set; }
			[XmlElement(ElementName = "paypal_ipn_customer_notified")]
			public string Paypal_ipn_customer_notified { get; set; }
			[XmlElement(ElementName = "base_shipping_discount_amount")]
			public string Base_shipping_discount_amount { get; set; }
			[XmlElement(ElementName = "base_subtotal_incl_tax")]
			public string Base_subtotal_incl_tax { get; set; }
			[XmlElement(ElementName = "shipping_discount_amount")]
			public string Shipping_discount_amount { get; set; }
			[XmlElement(ElementName = "subtotal_incl_tax")]
			public string Subtotal_incl_tax { get; set; }
			[XmlElement(ElementName = "customer_dob")]
			public string Customer_dob { get; set; }
			[XmlElement(ElementName = "customer_taxvat")]
			public string Customer_taxvat { get; set; }
			[XmlElement(ElementName = "discount_description")]
			public string Discount_description { get; set; }
			[XmlElement(ElementName = "x_forwarded_for")]
			public string X_forwarded_for { get; set; }
			[XmlElement(ElementName = "total_item_count")]
			public string Total_item_count { get; set; }
			[XmlElement(ElementName = "customer_gender")]
			public string Customer_gender { get; set; }
			[XmlElement(ElementName = "hidden_tax_amount")]
			public string Hidden_tax_amount { get; set; }
			[XmlElement(ElementName = "base_hidden_tax_amount")]
			public string Base_hidden_tax_amount { get; set; }
			[XmlElement(ElementName = "shipping_hidden_tax_amount")]
			public string Shipping_hidden_tax_amount { get; set; }
			[XmlElement(ElementName = "base_shipping_hidden_tax_amount")]
			public string Base_shipping_hidden_tax_amount { get; set; }
			[XmlElement(ElementName = "shipping_incl_tax")]
			public string Shipping_incl_tax { get; set; }
			[XmlElement(ElementName = "base_shipping_incl_tax")]
			public string Base_shipping_incl_tax { get; set; }
			[XmlElement(ElementName = "firstname")]
			public string Firstname { get; set; }
			[XmlElement(ElementName = "lastname")]
			public string Lastname { get; set; }
			[XmlElement(ElementName = "telephone")]
			public string Telephone { get; set; }
			[XmlElement(ElementName = "postcode")]
			public string Postcode { get; set; }
			[XmlElement(ElementName = "customer_tipo_pessoa")]
			public string Customer_tipo_pessoa { get; set; }
			[XmlElement(ElementName = "utm_source")]
			public string Utm_source { get; set; }
		}

		/// <summary>
		/// Holds the order list for one response.
		/// </summary>
		[XmlRoot(ElementName = "result")]
		public class Result
		{
			/// <summary>
			/// XmlElement on a list means each order appears as a sibling item element directly
			/// inside result, with no wrapper element. Two item elements give a list of two Items
			/// in document order.
			/// </summary>
			[XmlElement(ElementName = "item")]
			public List<Item> Item { get; set; }
		}

		/// <summary>
		/// Maps the salesOrderListResponse element. A nested class cannot share the name of its
		/// enclosing SalesOrderListResponse class, so the element name is supplied by this
		/// attribute instead.
		/// </summary>
		[XmlRoot(ElementName = "salesOrderListResponse")]
		public class SalesOrderListResponse2
		{
			[XmlElement(ElementName = "result")]
			public Result Result { get; set; }
		}

		[XmlRoot(ElementName = "Body")]
		public class Body
		{
			/// <summary>
			/// The property can keep the element's name because it sits in Body, not in the
			/// enclosing class whose name it would clash with.
			/// </summary>
			[XmlElement(ElementName = "salesOrderListResponse")]
			public SalesOrderListResponse2 SalesOrderListResponse { get; set; }
		}

		/// <summary>
		/// The root type to pass to the serializer; reading starts here and follows Body down to
		/// the items.
		/// </summary>
		[XmlRoot(ElementName = "Envelope")]
		public class Envelope
		{
			/// <summary>
			/// If no Body element is matched, this stays null and every deeper level is
			/// unreachable, so a reader must check each step for null before reaching the items.
			/// </summary>
			[XmlElement(ElementName = "Body")]
			public Body Body { get; set; }
		}

	}
}
