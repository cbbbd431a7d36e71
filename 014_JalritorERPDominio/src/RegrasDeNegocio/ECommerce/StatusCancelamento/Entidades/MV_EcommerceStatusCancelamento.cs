/*
 * Row model for an e-commerce cancellation status, holding its e-commerce code, status id and
 * description.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusCancelamento.Entidades
{
	public class MV_EcommerceStatusCancelamento
	{
		public int Cod { get; set; }

		public int CodEcommerce { get; set; }

		public int EditIndex { get; set; }

		public int IdStatusEcommerceCancelamento { get; set; }

		public string DescricaoStatusEcommerce { get; set; }
	}
}
