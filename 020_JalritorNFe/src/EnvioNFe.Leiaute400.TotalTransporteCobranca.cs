/*
 * Builds the totals, transport and billing sections of an NF-e 4.00 object graph from a flat NFe
 * entity. Each method reads the entity's fields and formats money, percentages and weights as
 * strings with a '.' separator through ValidarCampo.ValidarCampoDecimal, using the class's
 * precision fields. Optional groups and elements are created only when their values are positive
 * or non-empty, so absent data leaves those members null. Numeric codes are turned into schema
 * enum members by building an "Item{n}" name and checking it before parsing, and unknown codes
 * throw. The three methods share only those formatting fields and can be called in any order.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00;
using Jalritor.NF_e.UtilNFe;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.NF_e
{
    public partial class EnvioNFe
    {
        /// <summary>
        /// Always fills ICMSTot, writing its mandatory totals even when they are zero. ISSQNtot and
        /// retTrib are attached only when their trigger values are positive, so they stay null for
        /// goods-only invoices without retentions.
        /// </summary>
        private TNFeInfNFeTotal CriarTag_TNFeInfNFeTotal_4_00(NFe entNfe)
        {
            var tNFeInfNFeTotal = new TNFeInfNFeTotal();

            var icmsTot = new TNFeInfNFeTotalICMSTot();
            tNFeInfNFeTotal.ICMSTot = icmsTot;
            icmsTot.vBC = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalBaseCalculo, _decimal2casas, '.');
            icmsTot.vICMS = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotal, _decimal2casas, '.');
            icmsTot.vICMSDeson = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalDesonerado, _decimal2casas, '.');
            // These three destination-state values are optional, so a zero total leaves the member
            // null instead of writing "0.00".
            if (entNfe.IcmsUFDestino_ValorTotalFCP > 0) icmsTot.vFCPUFDest = ValidarCampo.ValidarCampoDecimal(entNfe.IcmsUFDestino_ValorTotalFCP, _decimal2casas, '.');
            if (entNfe.IcmsUfDestino_ValorTotal_UFDestino > 0) icmsTot.vICMSUFDest = ValidarCampo.ValidarCampoDecimal(entNfe.IcmsUfDestino_ValorTotal_UFDestino, _decimal2casas, '.');
            if (entNfe.IcmsUfDestino_ValorTotal_UFRemetente > 0) icmsTot.vICMSUFRemet = ValidarCampo.ValidarCampoDecimal(entNfe.IcmsUfDestino_ValorTotal_UFRemetente, _decimal2casas, '.');
            icmsTot.vFCP = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalFCP, _decimal2casas, '.');
            icmsTot.vBCST = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorBCST, _decimal2casas, '.');
            icmsTot.vST = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalST, _decimal2casas, '.');
            icmsTot.vFCPST = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalFCPST, _decimal2casas, '.');
            icmsTot.vFCPSTRet = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalFCPSTRet, _decimal2casas, '.');
            icmsTot.vProd = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalProdServicos, _decimal2casas, '.');
            icmsTot.vFrete = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalFrete, _decimal2casas, '.');
            icmsTot.vSeg = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalSeguro, _decimal2casas, '.');
            icmsTot.vDesc = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalDesconto, _decimal2casas, '.');
            icmsTot.vII = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalImpostoImportacao, _decimal2casas, '.');
            icmsTot.vIPI = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalIPI, _decimal2casas, '.');
            icmsTot.vIPIDevol = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalIPIDevolvido, _decimal2casas, '.');
            icmsTot.vPIS = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalPIS, _decimal2casas, '.');
            icmsTot.vCOFINS = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalCOFINS, _decimal2casas, '.');
            icmsTot.vOutro = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalOutro, _decimal2casas, '.');
            icmsTot.vNF = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorNF, _decimal2casas, '.');

            // The whole ISSQN group depends on the service total alone. With a service total of 0,
            // any ISSQN base, tax or deduction values are ignored.
            if (entNfe.Issqn_ValorTotalServico > 0)
            {
                var issqnTot = new TNFeInfNFeTotalISSQNtot();
                tNFeInfNFeTotal.ISSQNtot = issqnTot;
                // Each optional ISSQN value is set only when positive. For example, a base of
                // 150.5 becomes "150.50" when _decimal2casas means two decimals.
                if (entNfe.Issqn_ValorTotalBaseCalculo > 0) issqnTot.vBC = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorTotalBaseCalculo, _decimal2casas, '.');
                issqnTot.vServ = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorTotalServico, _decimal2casas, '.');
                if (entNfe.Issqn_ValorTotal > 0) issqnTot.vISS = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorTotal, _decimal2casas, '.');
                // COFINS is tied to the PIS condition, so a positive COFINS total is written only
                // when the PIS total is also positive.
                if (entNfe.Issqn_ValorTotalPIS > 0)
                {
                    issqnTot.vPIS = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorTotalPIS, _decimal2casas, '.');
                    issqnTot.vCOFINS = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorTotalCOFINS, _decimal2casas, '.');
                }
                // dCompet is always written in ISO date form, so every service invoice needs a
                // meaningful service date.
                issqnTot.dCompet = entNfe.Issqn_DataServico.ToString("yyyy-MM-dd");
                if (entNfe.Issqn_ValorDeducao > 0) issqnTot.vDeducao = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorDeducao, _decimal2casas, '.');
                if (entNfe.Issqn_Outro > 0) issqnTot.vOutro = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_Outro, _decimal2casas, '.');
                if (entNfe.Issqn_ValorDescIncond > 0) issqnTot.vDescIncond = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorDescIncond, _decimal2casas, '.');
                if (entNfe.Issqn_ValorDescCond > 0) issqnTot.vDescCond = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorDescCond, _decimal2casas, '.');
                if (entNfe.Issqn_ValorTotalRetencao > 0) issqnTot.vISSRet = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorTotalRetencao, _decimal2casas, '.');
                // A code of 0 or below means no special regime, and cRegTrib stays unset.
                if (entNfe.Issqn_CodRegimeEspTrib > 0)
                {
                    // For example, code 3 becomes "Item3". IsDefined rejects names that are not
                    // enum members, so bad codes raise a readable message instead of Enum.Parse's
                    // ArgumentException.
                    var cRegTrib1 = string.Format("Item{0}", entNfe.Issqn_CodRegimeEspTrib);
                    if (!Enum.IsDefined(typeof(TNFeInfNFeTotalISSQNtotCRegTrib), cRegTrib1)) throw new Exception("Código do Regime Especial ISSQN inválido!");
                    issqnTot.cRegTrib = (TNFeInfNFeTotalISSQNtotCRegTrib)Enum.Parse(typeof(TNFeInfNFeTotalISSQNtotCRegTrib), cRegTrib1);
                    // The Specified flag follows the XmlSerializer convention for optional
                    // value-type members. Without it, the parsed enum would not be emitted.
                    issqnTot.cRegTribSpecified = true;
                }
            }
            // The group is created if any one of the seven retention values is positive. Inside,
            // each member is still guarded on its own, so zero values stay null.
            if ((entNfe.Reten_ValorTotalBaseCalculoIRRF > 0) ||
                (entNfe.Reten_ValorTotalBCRetencaoPrevidencia > 0) ||
                (entNfe.Reten_ValorTotalRetencaoPrevidencia > 0) ||
                (entNfe.Reten_ValorTotalRetidoCONFIS > 0) ||
                (entNfe.Reten_ValorTotalRetidoCSLL > 0) ||
                (entNfe.Reten_ValorTotalRetidoIRRF > 0) ||
                (entNfe.Reten_ValorTotalRetidoPIS > 0))
            {
                var retTrib = new TNFeInfNFeTotalRetTrib();
                tNFeInfNFeTotal.retTrib = retTrib;
                if (entNfe.Reten_ValorTotalRetidoPIS > 0) retTrib.vRetPIS = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalRetidoPIS, _decimal2casas, '.');
                if (entNfe.Reten_ValorTotalRetidoCONFIS > 0) retTrib.vRetCOFINS = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalRetidoCONFIS, _decimal2casas, '.');
                if (entNfe.Reten_ValorTotalRetidoCSLL > 0) retTrib.vRetCSLL = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalRetidoCSLL, _decimal2casas, '.');
                if (entNfe.Reten_ValorTotalBaseCalculoIRRF > 0) retTrib.vBCIRRF = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalBaseCalculoIRRF, _decimal2casas, '.');
                if (entNfe.Reten_ValorTotalRetidoIRRF > 0) retTrib.vIRRF = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalRetidoIRRF, _decimal2casas, '.');
                if (entNfe.Reten_ValorTotalBCRetencaoPrevidencia > 0) retTrib.vBCRetPrev = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalBCRetencaoPrevidencia, _decimal2casas, '.');
                if (entNfe.Reten_ValorTotalRetencaoPrevidencia > 0) retTrib.vRetPrev = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalRetencaoPrevidencia, _decimal2casas, '.');
            }
            return tNFeInfNFeTotal;
        }

        /// <summary>
        /// Builds the transport group: freight mode, transporter, ICMS retention on transport,
        /// vehicle and trailers, and one volume entry.
        /// </summary>
        private TNFeInfNFeTransp CriarTag_TNFeInfNFeTransp_4_00(NFe entNfe)
        {
            var tNFeInfNFeTransp = new TNFeInfNFeTransp();
            // The freight mode code is mapped the same way as other codes, so 0 becomes "Item0". A
            // code with no matching member throws before anything else is built.
            var txModFrete = string.Format("Item{0}", entNfe.Trans_ModoFrete.ToString());
            if (!Enum.IsDefined(typeof(TNFeInfNFeTranspModFrete), txModFrete)) throw new Exception("Modelo do Frete inválido!");
            tNFeInfNFeTransp.modFrete = (TNFeInfNFeTranspModFrete)Enum.Parse(typeof(TNFeInfNFeTranspModFrete), txModFrete);
            // For mode Item9 the transporter block is left null. For every other mode it is
            // created, even if all its fields end up empty.
            if (tNFeInfNFeTransp.modFrete != TNFeInfNFeTranspModFrete.Item9)
            {
                tNFeInfNFeTransp.transporta = new TNFeInfNFeTranspTransporta();
                var t = tNFeInfNFeTransp.transporta;

                // An empty string counts as 0. Convert.ToDecimal returns 0 for null and throws
                // FormatException for text that is not a number, such as punctuated documents.
                decimal iCPF = entNfe.Trans_CPF == "" ? 0 : Convert.ToDecimal(entNfe.Trans_CPF);
                decimal iCNPJ = entNfe.Trans_CNPJ == "" ? 0 : Convert.ToDecimal(entNfe.Trans_CNPJ);
                // A positive CNPJ takes precedence. Otherwise CPF is chosen even when it is empty,
                // so Item may become "" or null.
                if (iCNPJ > 0)
                {
                    t.ItemElementName = ItemChoiceType6.CNPJ;
                    t.Item = entNfe.Trans_CNPJ?.PadLeft(14, '0');
                }
                else
                {
                    t.ItemElementName = ItemChoiceType6.CPF;
                    // Left-padding restores the fixed width, so "12345678901" stays as it is and
                    // "123" becomes "00000000123". PadLeft(14) does the same for CNPJ.
                    t.Item = entNfe.Trans_CPF?.PadLeft(11, '0');
                }

                if (!string.IsNullOrEmpty(entNfe.Trans_InscricaoEstadual)) t.IE = entNfe.Trans_InscricaoEstadual;
                if (entNfe.Trans_SiglaUF != "")
                {
                    // The state abbreviation is uppercased before parsing, so "sp" matches TUf.SP.
                    // A value that is not a TUf member throws ArgumentException.
                    TUf oUF = (TUf)Enum.Parse(typeof(TUf), entNfe.Trans_SiglaUF.ToUpper());
                    t.UF = oUF;
                    t.UFSpecified = true;
                }
                else
                {
                    t.UFSpecified = false;
                }
                if (!string.IsNullOrEmpty(entNfe.Trans_EnderecoCompleto)) t.xEnder = entNfe.Trans_EnderecoCompleto;
                if (!string.IsNullOrEmpty(entNfe.Trans_NomeMunicipio)) t.xMun = entNfe.Trans_NomeMunicipio;
                if (!string.IsNullOrEmpty(entNfe.Trans_NomeRazaoSocial)) t.xNome = entNfe.Trans_NomeRazaoSocial;
            }

            TNFeInfNFeTranspRetTransp tRetTrasp = null;
            // The retention group exists only when the generating municipality code converts to a
            // positive integer. Otherwise retTransp is assigned null at the end.
            if ((ConversorHelper.Int(entNfe.RetTrans_CodMunicipioGerador) > 0))
            {
                tRetTrasp = new TNFeInfNFeTranspRetTransp();
                tRetTrasp.vServ = ValidarCampo.ValidarCampoDecimal(entNfe.RetTrans_ValorServico, _decimal2casas, '.');
                tRetTrasp.vBCRet = ValidarCampo.ValidarCampoDecimal(entNfe.RetTrans_ValorBCICMS, _decimal2casas, '.');
                // The rate uses the four-decimal precision field, while the amounts use two.
                tRetTrasp.pICMSRet = ValidarCampo.ValidarCampoDecimal(entNfe.RetTrans_PercICMSRet, _decimal4casas, '.');
                tRetTrasp.vICMSRet = ValidarCampo.ValidarCampoDecimal(entNfe.RetTrans_ValorICMS, _decimal2casas, '.');
                // Dots are stripped from the CFOP, so "5.353" becomes "5353". A null CFOP throws
                // here.
                tRetTrasp.CFOP = entNfe.RetTrans_CFOP.Replace(".", "");
                tRetTrasp.cMunFG = entNfe.RetTrans_CodMunicipioGerador;
            }
            tNFeInfNFeTransp.retTransp = tRetTrasp;

            // The two lists grow in step. Each object in Items is paired by index with a choice
            // value that tells the serializer whether to write it as veicTransp or reboque, so
            // their order and length must match.
            IList<object> listaTransporte = new List<object>();
            IList<ItemsChoiceType5> listaTransporteChoice = new List<ItemsChoiceType5>();
            // When the local-destination identifier equals 2, neither vehicle nor trailers are
            // added, whatever the entity holds.
            if (entNfe.Ide_IdentLocalDestino != 2)
            {
                if (!string.IsNullOrEmpty(entNfe.VeiTrans_Placa))
                {
                    var veiculo = new TVeiculo();
                    // The plate is normalised by uppercasing and removing hyphens and spaces, so
                    // "abc-1234" becomes "ABC1234".
                    veiculo.placa = (entNfe.VeiTrans_Placa.ToUpper().Replace("-", "").Replace(" ", ""));
                    if (!string.IsNullOrEmpty(entNfe.VeiTrans_SiglaUF))
                    {
                        TUf oUF = (TUf)Enum.Parse(typeof(TUf), entNfe.VeiTrans_SiglaUF.ToUpper());
                        veiculo.UF = oUF;
                        veiculo.UFSpecified = true;
                    }
                    if (!string.IsNullOrEmpty(entNfe.VeiTrans_RNTC)) veiculo.RNTC = entNfe.VeiTrans_RNTC;

                    listaTransporte.Add(veiculo);
                    listaTransporteChoice.Add(ItemsChoiceType5.veicTransp);
                }
                // Each trailer must carry a valid UF, because it is parsed without an emptiness
                // check and an empty value throws.
                if (entNfe.ListaReboques.Count > 0)
                {
                    foreach (var entReboque in entNfe.ListaReboques)
                    {
                        var veiculo = new TVeiculo();
                        veiculo.placa = (entReboque.Placa.ToUpper().Replace("-", "").Replace(" ", ""));
                        TUf oUF = (TUf)Enum.Parse(typeof(TUf), entReboque.UF.ToUpper());
                        veiculo.UF = oUF;
                        if (!string.IsNullOrEmpty(oUF.ToString())) veiculo.UFSpecified = true;
                        if (!string.IsNullOrEmpty(entReboque.RNTC)) veiculo.RNTC = entReboque.RNTC;
                        listaTransporte.Add(veiculo);
                        listaTransporteChoice.Add(ItemsChoiceType5.reboque);
                    }
                }
            }
            // When no vehicle or trailer was added, Items and ItemsElementName are left null
            // rather than set to empty arrays.
            if (listaTransporte.Count > 0)
            {
                tNFeInfNFeTransp.Items = listaTransporte.ToArray();
                tNFeInfNFeTransp.ItemsElementName = listaTransporteChoice.ToArray();
            }

            // Exactly one volume entry is always attached, even when every volume field below is
            // empty.
            var tVol = new TNFeInfNFeTranspVol();
            tNFeInfNFeTransp.vol = new TNFeInfNFeTranspVol[] { tVol };
            if (!string.IsNullOrEmpty(entNfe.Vol_Especie)) tVol.esp = entNfe.Vol_Especie;
            if (!string.IsNullOrEmpty(entNfe.Vol_Marca)) tVol.marca = entNfe.Vol_Marca;
            // A numbering of "0" is treated the same as no numbering.
            if (!string.IsNullOrEmpty(entNfe.Vol_Numeracao)) { if (entNfe.Vol_Numeracao != "0") tVol.nVol = entNfe.Vol_Numeracao; }
            // Weights use the three-decimal precision field and are written only when positive.
            if (entNfe.Vol_PesoBruto > 0) tVol.pesoB = ValidarCampo.ValidarCampoDecimal(entNfe.Vol_PesoBruto, _decimal3casas, '.');
            if (entNfe.Vol_PesoLiquido > 0) tVol.pesoL = ValidarCampo.ValidarCampoDecimal(entNfe.Vol_PesoLiquido, _decimal3casas, '.');
            if (entNfe.Vol_Quantidade > 0) tVol.qVol = (entNfe.Vol_Quantidade).ToString();
            // At most one seal is written, taken from the single seal string.
            if (!string.IsNullOrEmpty(entNfe.Vol_nLacre))
            {
                var t2 = new TNFeInfNFeTranspVolLacres();
                tVol.lacres = new TNFeInfNFeTranspVolLacres[] { t2 };
                t2.nLacre = entNfe.Vol_nLacre;
            }
            return tNFeInfNFeTransp;
        }

        /// <summary>
        /// Builds the billing group. It always returns an object, which may have neither an invoice
        /// nor any instalments.
        /// </summary>
        private TNFeInfNFeCobr CriarTag_TNFeInfNFeCobr_4_00(NFe entNfe)
        {
            TNFeInfNFeCobr tNFeInfNFeCobr = new TNFeInfNFeCobr();

            // Both values are formatted up front but used only when the invoice block below is
            // created.
            var vL = ValidarCampo.ValidarCampoDecimal(entNfe.Fat_ValorLiquido, _decimal2casas, '.');
            var vO = ValidarCampo.ValidarCampoDecimal(entNfe.Fat_ValorOriginal, _decimal2casas, '.');

            // The invoice block requires both the net and the original value to be positive. The
            // discount is then always written, as "0.00" when zero.
            if (entNfe.Fat_ValorLiquido > 0 && entNfe.Fat_ValorOriginal > 0)
            {
                var tFat = new TNFeInfNFeCobrFat();
                tNFeInfNFeCobr.fat = tFat;
                tFat.nFat = entNfe.Fat_NumeroFatura;
                tFat.vOrig = vO;
                tFat.vDesc = ValidarCampo.ValidarCampoDecimal(entNfe.Fat_ValorDesconto, _decimal2casas, '.');
                tFat.vLiq = vL;
            }

            IList<TNFeInfNFeCobrDup> listaDuplicatas = new List<TNFeInfNFeCobrDup>();
            // Instalments are sorted by due date before filtering. Convert.ToDateTime throws on an
            // unparseable date here, before the TryParse fallback below is reached.
            List<NFeDuplicata> listaDuplicatasOrderBy = entNfe.ListaDuplicatas.OrderBy(lista => Convert.ToDateTime(lista.Dup_DataVencimento)).ToList();
            int i = 0;
            if (listaDuplicatasOrderBy.Count > 0)
            {
                foreach (var entDuplicata in listaDuplicatasOrderBy)
                {
                    // Instalments with payment form 1 or 3 are skipped and produce no dup entry.
                    if ((entDuplicata.Dup_FormaPagamento != 1) && (entDuplicata.Dup_FormaPagamento != 3))
                    {
                        var tDuplicata = new TNFeInfNFeCobrDup();
                        // An unparseable date would fall back to the current time, then be
                        // formatted with the class's _dataFormat.
                        DateTime dVenc = DateTime.TryParse(entDuplicata.Dup_DataVencimento, out DateTime dt) ? dt : DateTime.Now;
                        tDuplicata.dVenc = dVenc.ToString(_dataFormat);
                        // Numbers count only the instalments kept, in due-date order. With three
                        // kept out of four, they are "001", "002" and "003", and the skipped one
                        // uses no number.
                        tDuplicata.nDup = (++i).ToString("000");
                        tDuplicata.vDup = ValidarCampo.ValidarCampoDecimal(entDuplicata.Dup_ValorDuplicata, _decimal2casas, '.');
                        listaDuplicatas.Add(tDuplicata);
                    }
                }
            }
            // dup stays null when no instalment passed the filter.
            if (listaDuplicatas.Count > 0) tNFeInfNFeCobr.dup = listaDuplicatas.ToArray();
            return tNFeInfNFeCobr;
        }
    }
}
