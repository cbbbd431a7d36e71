/*
 * Builds the per-item tax block of an NF-e 4.00 document from an NFeItem and its parent NFe. The
 * ICMS, IPI, ISSQN and II groups are collected in that order into a list that becomes Items. PIS
 * and COFINS are always created as separate properties, each with a form picked by CST. The
 * destination-state ICMS group is added only under specific conditions. Decimal fields are
 * formatted through ValidarCampo with two or four decimals and a dot separator, and coded fields
 * are turned into enum member names of the form "Item" plus the value, so an unknown code throws.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Serialization;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00;
using Jalritor.NF_e.UtilNFe;

namespace Jalritor.NF_e
{
	public partial class EnvioNFe
	{
		/// <summary>
		/// Cria a tag de imposto
		/// </summary>
		/// <param name="nfeItem">todo o item da NFe</param>
		private TNFeInfNFeDetImposto CriarTag_TNFeInfNFeDetImposto_4_00(NFeItem nfeItem, NFe entNfe)
		{
			TNFeInfNFeDetImposto nfeDI = new TNFeInfNFeDetImposto();

			// The order of Add calls below sets the order of the Items array: ICMS, then IPI,
			// ISSQN and II.
			IList<object> items = new List<object>();

			// 1 GRUPO ICMS 
			{
				// A null result from the ICMS helper leaves the ICMS group out of Items entirely
				// instead of adding an empty wrapper.
				var icms = CriarTag_ICMS_4_00(nfeItem, entNfe.Ide_Final, entNfe.Emit_SiglaUF, entNfe.Emit_OptanteROTST);
				if (icms != null)
				{
					var itemICMSNFe = new TNFeInfNFeDetImpostoICMS();
					itemICMSNFe.Item = icms;
					items.Add(itemICMSNFe);
				}
			}

			// 2 GRUPO IPI
			if (nfeItem.Prod_IpiCST != -1)
			{
				// A CST of -1 means the item has no IPI group; every other value creates one.
				var ipi = new TIpi();

				// Empty optional strings become null so the fields stay unset. The producer CNPJ
				// is left-padded with zeros to 14 characters, so "1234" becomes "00000000001234".
				ipi.CNPJProd = string.IsNullOrEmpty(nfeItem.Prod_IpiCNPJProdutor) ? null : nfeItem.Prod_IpiCNPJProdutor.PadLeft(14, '0');
				ipi.cSelo = string.IsNullOrEmpty(nfeItem.Prod_IpiCodSelo) ? null: nfeItem.Prod_IpiCodSelo;
				ipi.qSelo = string.IsNullOrEmpty(nfeItem.Prod_IpiQuatSelo) ? null : nfeItem.Prod_IpiQuatSelo;
				// An empty enquadramento code falls back to "999" instead of being left null.
				ipi.cEnq = string.IsNullOrEmpty(nfeItem.Prod_IpiCodEnquadra) ? "999" : nfeItem.Prod_IpiCodEnquadra;

				object itemipi;
				// CSTs 0, 49, 50 and 99 build the taxed IPI form, and 1 to 5 and 51 to 55 build
				// the non-taxed form. Any other value leaves Item unset while the IPI group is
				// still added.
				switch (nfeItem.Prod_IpiCST)
				{
					case 0:
						itemipi = CriarTag_IPITrib_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
					case 49:
						itemipi = CriarTag_IPITrib_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
					case 50:
						itemipi = CriarTag_IPITrib_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
					case 99:
						itemipi = CriarTag_IPITrib_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
					case 1:
						itemipi = CriarTag_IPIINT_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
					case 2:
						itemipi = CriarTag_IPIINT_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
					case 3:
						itemipi = CriarTag_IPIINT_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
					case 4:
					case 5:
						itemipi = CriarTag_IPIINT_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
					case 51:
						itemipi = CriarTag_IPIINT_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
					case 52:
						itemipi = CriarTag_IPIINT_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
					case 53:
						itemipi = CriarTag_IPIINT_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
					case 54:
						itemipi = CriarTag_IPIINT_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
					case 55:
						itemipi = CriarTag_IPIINT_4_00(nfeItem);
						ipi.Item = itemipi;
						break;
				}

				items.Add(ipi);
			}

			// 3 GRUPO ISSQN
			if (nfeItem.Prod_Servico == true)
			{
				// ISSQN is built only for items flagged as services. The base and value use two
				// decimals and the rate uses four.
				var issqn = new TNFeInfNFeDetImpostoISSQN();
				issqn.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Issqn_ValorBC, _decimal2casas, '.');
				issqn.vAliq = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Issqn_ValorAliquota, _decimal4casas, '.');
				issqn.vISSQN = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Issqn_Valor, _decimal2casas, '.');
				issqn.cMunFG = nfeItem.Prod_Issqn_CodMunGerador.ToString();

				// The enum member name is "Item" followed by the code exactly as ToString prints
				// it. IsDefined is checked first, so an unknown code raises this
				// Portuguese-message Exception rather than the ArgumentException from Enum.Parse.
				// Both checks are case-sensitive.
				string stritemissqn = string.Format("Item{0}", nfeItem.Prod_Issqn_CodListServ);
				if (!Enum.IsDefined(typeof(TCListServ), stritemissqn))
					throw new Exception("Item da Lista de Serviços inválida!");
				issqn.cListServ = (TCListServ)Enum.Parse(typeof(TCListServ), stritemissqn);

				// Retention is written only when positive; zero or a negative value leaves vISSRet
				// unset.
				if (nfeItem.Prod_Issqn_ValorRetencao > 0)
					issqn.vISSRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Issqn_ValorRetencao, _decimal2casas, '.');

				// This uses the same "Item" plus value check-then-parse pattern as the service
				// list code.
				string strIndISS = string.Format("Item{0}", nfeItem.Prod_Issqn_IndISS);
				if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoISSQNIndISS), strIndISS))
					throw new Exception("Indicador de exigibilidade do ISS inválido!");
				issqn.indISS = (TNFeInfNFeDetImpostoISSQNIndISS)Enum.Parse(typeof(TNFeInfNFeDetImpostoISSQNIndISS), strIndISS);

				string strIndIncentivo = string.Format("Item{0}", nfeItem.Prod_Issqn_IndIncentivo);
				if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoISSQNIndIncentivo), strIndIncentivo))
					throw new Exception("Indicador de incentivo fiscal inválido!");
				issqn.indIncentivo = (TNFeInfNFeDetImpostoISSQNIndIncentivo)Enum.Parse(typeof(TNFeInfNFeDetImpostoISSQNIndIncentivo), strIndIncentivo);
				items.Add(issqn);
			}

			// 4 GRUPO II
			if (nfeItem.ListaDadosImportacao.Count > 0)
			{
				// The group is triggered by the item having at least one import record, but its
				// four values come from the item's own fields, not from the list.
				var ii = new TNFeInfNFeDetImpostoII();
				ii.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IiValorBC, _decimal2casas, '.');
				ii.vDespAdu = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IiValorDespAdu, _decimal2casas, '.');
				ii.vII = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IiValor, _decimal2casas, '.');
				ii.vIOF = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IiValorOperFinanc, _decimal2casas, '.');
				items.Add(ii);
			}

			// Items is fixed at this point; PIS, COFINS and ICMSUFDest are separate properties set
			// afterwards.
			nfeDI.Items = items.ToArray();

			// 5 cria a tag do grupo PIS
			nfeDI.PIS = new TNFeInfNFeDetImpostoPIS();
			// The PIS element always exists. CSTs 1 and 2 build the rate form, 3 the quantity
			// form, 4 to 9 the non-taxed form, and 49 to 56, 60 to 67, 70 to 75, 98 and 99 the
			// other form. Any remaining CST leaves Item null inside an existing PIS element.
			object itempis;
			switch (nfeItem.Prod_PisCst)
			{
				case 1:
					itempis = CriarTag_PISAliq_4_00(nfeItem);
					nfeDI.PIS.Item = itempis;
					break;
				case 2:
					itempis = CriarTag_PISAliq_4_00(nfeItem);
					nfeDI.PIS.Item = itempis;
					break;
				case 3:
					itempis = CriarTag_PISQtde_4_00(nfeItem);
					nfeDI.PIS.Item = itempis;
					break;
				case 4:
				case 5:
				case 6:
				case 7:
				case 8:
				case 9:
					itempis = CriarTag_PISNt_4_00(nfeItem);
					nfeDI.PIS.Item = itempis;
					break;
				case 49:
				case 50:
				case 51:
				case 52:
				case 53:
				case 54:
				case 55:
				case 56:
				case 60:
				case 61:
				case 62:
				case 63:
				case 64:
				case 65:
				case 66:
				case 67:
				case 70:
				case 71:
				case 72:
				case 73:
				case 74:
				case 75:
				case 98:
				case 99:
					itempis = CriarTag_PISOutr_4_00(nfeItem);
					nfeDI.PIS.Item = itempis;
					break;
				default:
					nfeDI.PIS.Item = null;
					break;
			}

			// 6 cria a tag do grupo COFINS
			nfeDI.COFINS = new TNFeInfNFeDetImpostoCOFINS();
			// COFINS uses exactly the same CST-to-form mapping as PIS, including a null Item for
			// unlisted codes.
			object itemcofins;
			switch (nfeItem.Prod_CofinsCst)
			{
				case 1:
					itemcofins = CriarTag_COFINSAliq_4_00(nfeItem);
					nfeDI.COFINS.Item = itemcofins;
					break;
				case 2:
					itemcofins = CriarTag_COFINSAliq_4_00(nfeItem);
					nfeDI.COFINS.Item = itemcofins;
					break;
				case 3:
					itemcofins = CriarTag_COFINSQtde_4_00(nfeItem);
					nfeDI.COFINS.Item = itemcofins;
					break;
				case 4:
				case 5:
				case 6:
				case 7:
				case 8:
				case 9:
					itemcofins = CriarTag_COFINSNT_4_00(nfeItem);
					nfeDI.COFINS.Item = itemcofins;
					break;
				case 49:
				case 50:
				case 51:
				case 52:
				case 53:
				case 54:
				case 55:
				case 56:
				case 60:
				case 61:
				case 62:
				case 63:
				case 64:
				case 65:
				case 66:
				case 67:
				case 70:
				case 71:
				case 72:
				case 73:
				case 74:
				case 75:
				case 98:
				case 99:
					itemcofins = CriarTag_COFINSOutr_4_00(nfeItem);
					nfeDI.COFINS.Item = itemcofins;
					break;
				default:
					nfeDI.COFINS.Item = null;
					break;
			}

			// 7 cria a tag do grupo ICMS UF Destino
			if ((entNfe.Ide_IdentLocalDestino == 2 && entNfe.Ide_Final == 1 && entNfe.Dest_IndicadorIE == 9 && nfeItem.Prod_Servico == false) || (nfeItem.Prod_IcmsValor_UFDestino + nfeItem.Prod_IcmsValor_UFRementete > 0)) 
			{
				// The group is created when destination id is 2, Ide_Final is 1, the IE indicator
				// is 9 and the item is not a service. It is also created whenever the destination
				// and sender ICMS values add up to more than zero, even for a service item.
				nfeDI.ICMSUFDest = new TNFeInfNFeDetImpostoICMSUFDest();
				nfeDI.ICMSUFDest.vBCUFDest = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC_UFDestino, _decimal2casas, '.');
				nfeDI.ICMSUFDest.vBCFCPUFDest = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCFCP_UFDestino, _decimal2casas, '.');
				nfeDI.ICMSUFDest.pFCPUFDest = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercFCP_UFDestino, _decimal4casas, '.');
				nfeDI.ICMSUFDest.pICMSUFDest = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquotaInterna_UFDestino, _decimal4casas, '.');
				// pICMSInter is chosen as an enum member name. A rate in (0, 12] is formatted to
				// two decimals with the dot removed, so 12 formatted as "12.00" gives "Item1200".
				// A rate in range with no matching member makes Enum.Parse throw further down.
				string strPICMSInter = "";
				if(nfeItem.Prod_IcmsAliquotaInterestadual_UFDestino > 0 && nfeItem.Prod_IcmsAliquotaInterestadual_UFDestino <= 12)
				{
					strPICMSInter = string.Format("Item{0}", ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquotaInterestadual_UFDestino, _decimal2casas, '.').Replace(".", ""));
				}
				else 
				{
					// When the rate is zero, negative or above 12, origins 1, 2, 3 and 8 force
					// "Item400" without looking at the states.
					if (nfeItem.Prod_IcmsOrig == 1 || nfeItem.Prod_IcmsOrig == 2 || nfeItem.Prod_IcmsOrig == 3 || nfeItem.Prod_IcmsOrig == 8)
					{
						strPICMSInter = "Item400";
					}
					else
					{
						// Both state codes are upper-cased before parsing, so case does not
						// matter, but an unrecognised code throws here. An emitter among RS, SC,
						// PR, SP, RJ and MG selling to a state outside those six gets "Item700".
						// Every other pairing, including SP to RJ, gets "Item1200".
						TUfEmi eUfEmi = (TUfEmi)Enum.Parse(typeof(TUfEmi), entNfe.Emit_SiglaUF.ToUpper());
						TUf eUfDest = (TUf)Enum.Parse(typeof(TUf), entNfe.Dest_SiglaUF.ToUpper());
						if (
							(eUfEmi == TUfEmi.RS || eUfEmi == TUfEmi.SC || eUfEmi == TUfEmi.PR || eUfEmi == TUfEmi.SP || eUfEmi == TUfEmi.RJ || eUfEmi == TUfEmi.MG)
							&& (eUfDest != TUf.RS && eUfDest != TUf.SC && eUfDest != TUf.PR && eUfDest != TUf.SP && eUfDest != TUf.RJ && eUfDest != TUf.MG)
							
						) 
						{
							strPICMSInter = "Item700";
						}
						else 
						{
							strPICMSInter = "Item1200";
						}
					}						
				}
				nfeDI.ICMSUFDest.pICMSInter = (TNFeInfNFeDetImpostoICMSUFDestPICMSInter)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSUFDestPICMSInter), strPICMSInter);
				// The share percentage uses four decimals, while the FCP, destination and sender
				// values use two.
				nfeDI.ICMSUFDest.pICMSInterPart = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercProvisorio_UFDestino, _decimal4casas, '.');
				nfeDI.ICMSUFDest.vFCPUFDest = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP_UFDestino, _decimal2casas, '.');
				nfeDI.ICMSUFDest.vICMSUFDest = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor_UFDestino, _decimal2casas, '.');
				nfeDI.ICMSUFDest.vICMSUFRemet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor_UFRementete, _decimal2casas, '.');
			}

			return nfeDI;
		}
	}
}
