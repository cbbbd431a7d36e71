/*
 * Builds the returned-goods tax tag for an item, or returns null so the caller can omit it.
 */
using System.Security.Cryptography.X509Certificates;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.UtilNFe;

namespace Jalritor.NF_e
{
	public partial class EnvioNFe
	{
		/// <summary>
		/// Criar tag do imposto devolv
		/// </summary>
		private Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoDevol CriarTag_TNFeInfNFeDetImpostoDevol_4_00(NFeItem nfeItem, NFe entNfe)
		{
			// Null is returned only when both values are zero. If either is nonzero, both fields
			// are filled, and a zero one is written as a formatted zero.
			if (nfeItem.Prod_PercentualDevolucao == 0 && nfeItem.Prod_IpiValorDevolucao == 0)
				return null;

			var nfeIDD = new Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoDevol();
			nfeIDD.pDevol = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PercentualDevolucao, _decimal2casas, '.');

			var devolvIPI = new Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoDevolIPI();
			devolvIPI.vIPIDevol = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiValorDevolucao, _decimal2casas, '.');
			nfeIDD.IPI = devolvIPI;

			return nfeIDD;
		}
	}
}
