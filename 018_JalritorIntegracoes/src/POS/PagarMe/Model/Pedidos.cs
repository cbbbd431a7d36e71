/*
 * JSON shapes for Pagar.me orders. The lowercase, underscore-separated property names are
 * serialized as the JSON keys. PedidoDireto fills DirectOrderRequest, with its customer, items and
 * PoiPaymentSettings, to create an order. It reads PendingOrders and Data from the order listing,
 * and sends CloseOrderRequest as the body that closes an order. The constructors set the defaults
 * that PedidoDireto relies on.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.POS.PagarMe.Model
{
    public class PoiPaymentSettings
    {
        public string visible { get; set; }
        public string print_order_receipt { get; set; }

        public List<string> devices_serial_number { get; set; }

        public PaymentSetup payment_setup { get; set; }

        /// <summary>
        /// visible and print_order_receipt are strings, so they are written as JSON strings "true"
        /// and "false", not as booleans.
        /// </summary>
        public PoiPaymentSettings(string paymentSetupType, int parcelas)
        {
            visible = "true";
            print_order_receipt = "false";
            devices_serial_number = new List<string>();
            payment_setup = new PaymentSetup(paymentSetupType, parcelas);
        }

        /// <summary>
        /// The list is created in the constructor, so adding works unless the property was later
        /// set to null.
        /// </summary>
        public void AddDeviceSerialNumber(string deviceSerialNumber)
        {
            devices_serial_number.Add(deviceSerialNumber);
        }
    }

    public class PendingOrders
    {
        public List<Data> Data { get; set; }
    }

    public class Data
    {
        public string id { get; set; }
    }

    public class PaymentSetup
    {
        public PaymentSetup(string type, int parcelas)
        {
            this.type = type;
            this.installments = parcelas;
            // The installment type is fixed at "merchant" for every payment setup built here.
            installment_type = "merchant";
        }

        public string type { get; set; }

        public int installments { get; set; }

        public string installment_type { get; set; }
    }

    public class OrderItem
    {
        public OrderItem(int amount, string description, string quantity)
        {
            this.amount = amount;
            this.description = description;
            this.quantity = quantity;
        }

        /// <summary>
        /// PedidoDireto puts the amount here in integer cents.
        /// </summary>
        public int amount { get; set; }

        public string description { get; set; }

        public string quantity { get; set; }
    }

    public class DirectOrderResponse
    {        
        public string id { get; set; }
    }

    public class DirectOrderRequest
    {
        /// <summary>
        /// Starts with an empty item list and an open order. poi_payment_settings stays null until
        /// assigned.
        /// </summary>
        public DirectOrderRequest(string displayName)
        {
            this.items = new List<OrderItem>();
            this.closed = false;
            display_name = displayName;
        }

        public Customer customer { get; set; }

        public List<OrderItem> items { get; set; }

        public bool closed { get; set; }

        public PoiPaymentSettings poi_payment_settings { get; set; }

        public string display_name { get; set; }


        public void AddCustomer(string name, string email)
        {
            this.customer = new Customer(name, email);
        }

        public void AddItem(int amount, string description, string quantity)
        {
            items.Add(new OrderItem(amount, description, quantity));
        }

        /// <summary>
        /// Requires poi_payment_settings to be assigned first. Otherwise the call throws a
        /// NullReferenceException.
        /// </summary>
        public void AddDeviceSerialNumber(string addDeviceSerialNumber)
        {
            poi_payment_settings.AddDeviceSerialNumber(addDeviceSerialNumber);
        }
    }

    public class Customer
    {
        public Customer(string name, string email)
        {
            this.name = name;
            this.email = email;
        }

        public string name { get; set; }

        public string email { get; set; }
    }

    public class CloseOrderRequest
    {
        /// <summary>
        /// PedidoDireto.CancelaPedidosPendentes sends "canceled" here.
        /// </summary>
        public string status { get; set; }
    }
}
