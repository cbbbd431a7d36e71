// Members of TAB_PreVenda that the e-commerce order integration writes (IntegrarPedido: the
// tracking code sent to the store, the time of the last integration), as TAB_Pedidos holds them;
// the map leaves them to EF's conventions.
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PreVenda
    {
        public bool? CodigoRastreioIntegradoEcommerce { get; set; }
        public DateTime? DataUltimaIntegracao { get; set; }
    }
}
