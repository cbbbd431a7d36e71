/*
 * Looks up one status mapping by code and returns it as the flat model. When the code is absent,
 * it throws a business-rule error naming that code.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusAtualizacao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusAtualizacao
{
	public class PesquisarStatusAtualizacao
	{
		private DataBaseEntities _db;

		public PesquisarStatusAtualizacao(DataBaseEntities db = null)
		{
			if (db != null)
			{
				_db = db;
			}
			else
			{
				_db = new DataBaseEntities();
			}
		}

		public MV_EcommerceStatusAtualizacao Pesquisar(int codStatusAtualizacao)
		{
			// Only Cod, CodStatusERP and StatusEcommerce are projected. The other model fields
			// keep their defaults, so TipoAtualizacaoDocumento reads as the enum's default value.
			var mvEcommerceStatusAtualizacao = (from es in _db.TAB_EcommerceStatusAtualizacao
												where es.Cod == codStatusAtualizacao
												select new MV_EcommerceStatusAtualizacao()
												{
													Cod = es.Cod,
													CodStatusERP = es.CodStatusERP,
													StatusEcommerce = es.StatusEcommerce
												}).FirstOrDefault();

			if (mvEcommerceStatusAtualizacao == null)
				throw new RegraDeNegocioException(string.Format("Status de Integração [{0}] não encontrado!", codStatusAtualizacao));

			return mvEcommerceStatusAtualizacao;
		}
	}
}
