/*
 * Builds the PIS, COFINS, traceability, medicine, fuel and totals parts of the layout 4.00 NFC-e
 * object model from NFeItem and NFe entities. Each PIS and COFINS builder turns the item's numeric
 * CST into an enum member name, "Item" plus two digits, and parses it into that group's own CST
 * enum. Money and quantity values pass through ValidarCampo.ValidarCampoDecimal with a '.'
 * separator and one of the class's format fields, such as _decimal2casas. The medicine and fuel
 * builders append to the product's shared Items array and keep what is already there, so calling
 * both on one product leaves both lists in it, in call order. The totals builder always fills
 * ICMSTot and adds ISSQNtot only when there is an ISSQN total.
 */
using Jalritor.NF_e.Entidade;

using Jalritor.NF_e.UtilNFe;
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00;

namespace Jalritor.NF_e
{
    public partial class EnvioNFCe
    {
        #region TAGs DO XML COM LAYOUT 4.00

        /// <summary>
        /// Builds PISAliq, where the item's base value, rate and PIS value are copied as given;
        /// nothing is computed here.
        /// </summary>
        private object CriarTag_PISAliq_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISPISAliq PISAliq = new TNFeInfNFeDetImpostoPISPISAliq();

            // The CST is padded to two digits to match the enum's member names: CST 1 gives "01"
            // and the name "Item01", while CST 50 gives "Item50".
            string itemPis = string.Format("Item{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            // Enum.Parse throws ArgumentException when the name is not a member of this group's
            // enum, so a CST that belongs to another PIS group fails here.
            PISAliq.CST = (TNFeInfNFeDetImpostoPISPISAliqCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISAliqCST), itemPis);

            // All three values go through the same formatter with _decimal2casas and a '.'
            // separator, and the strings it returns are stored in the schema fields.
            PISAliq.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisAliq_ValorBC, _decimal2casas, '.');
            PISAliq.pPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisAliq_PercAliquota, _decimal2casas, '.');
            PISAliq.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Pis_Valor, _decimal2casas, '.');

            return PISAliq;
        }

        /// <summary>
        /// Builds PISQtde, which carries a base quantity and a value per unit in place of PISAliq's
        /// base value and rate.
        /// </summary>
        private object CriarTag_PISQtde_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISPISQtde PISQtde = new TNFeInfNFeDetImpostoPISPISQtde();

            string itemPis = string.Format("Item{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            PISQtde.CST = (TNFeInfNFeDetImpostoPISPISQtdeCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISQtdeCST), itemPis);

            // The quantity also uses _decimal2casas, the same format as the money fields in this
            // group.
            PISQtde.qBCProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisQ_QuantBCProd, _decimal2casas, '.');
            PISQtde.vAliqProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisQ_ValorAliquota, _decimal2casas, '.');
            PISQtde.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Pis_Valor, _decimal2casas, '.');

            return PISQtde;
        }

        /// <summary>
        /// Builds PISOutr, where the base value and the rate are written through a choice list
        /// rather than through fixed properties.
        /// </summary>
        private object CriarTag_PISOutr_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISPISOutr PISOutr = new TNFeInfNFeDetImpostoPISPISOutr();

            string itemPis = string.Format("Item{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            PISOutr.CST = (TNFeInfNFeDetImpostoPISPISOutrCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISOutrCST), itemPis);

            PISOutr.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Pis_Valor, _decimal2casas, '.');

            // The two lists form pairs: the value at each index in lstString is written under the
            // element name at the same index in lstEnums, so every Add to one list needs a
            // matching Add to the other, in the same order.
            IList<string> lstString = new List<string>();
            IList<ItemsChoiceType1> lstEnums = new List<ItemsChoiceType1>();

            // vBC is added first and pPIS second, and the element names are added in that same
            // order.
            lstString.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisOut_ValorBC, _decimal2casas, '.'));
            lstEnums.Add(ItemsChoiceType1.vBC);

            lstString.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisOut_PercAliquota, _decimal2casas, '.'));
            lstEnums.Add(ItemsChoiceType1.pPIS);

            // Items and ItemsElementName are read together by index, so both arrays must have the
            // same length.
            PISOutr.Items = lstString.ToArray();
            PISOutr.ItemsElementName = lstEnums.ToArray();

            return PISOutr;
        }

        /// <summary>
        /// Builds PISNT, which carries only the CST.
        /// </summary>
        private object CriarTag_PISNt_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISPISNT PISNT = new TNFeInfNFeDetImpostoPISPISNT();

            string itemPis = string.Format("Item{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            PISNT.CST = (TNFeInfNFeDetImpostoPISPISNTCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISNTCST), itemPis);

            return PISNT;
        }

        /// <summary>
        /// Builds COFINSAliq in the same way as PISAliq, but reads the item's COFINS CST and COFINS
        /// fields.
        /// </summary>
        private object CriarTag_COFINSAliq_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSCOFINSAliq CONFIN = new TNFeInfNFeDetImpostoCOFINSCOFINSAliq();

            // As with PIS, CST 1 becomes "Item01", and a CST that is not a member of this group's
            // enum makes Enum.Parse throw.
            string itemCofins = string.Format("Item{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            CONFIN.CST = (TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST), itemCofins);

            CONFIN.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsAliq_ValorBC, _decimal2casas, '.');
            CONFIN.pCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsAliq_PercAliquota, _decimal2casas, '.');
            CONFIN.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Cofins_Valor, _decimal2casas, '.');

            return CONFIN;
        }

        /// <summary>
        /// Builds the COFINSQtde group, where COFINS is a quantity times a value per unit.
        /// </summary>
        private object CriarTag_COFINSQtde_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSCOFINSQtde CONFIN = new TNFeInfNFeDetImpostoCOFINSCOFINSQtde();

            string itemCofins = string.Format("Item{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            CONFIN.CST = (TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST), itemCofins);

            CONFIN.qBCProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsQ_QuantBCProd, _decimal2casas, '.');
            // The value per unit is read from Prod_CofinsQ_ValorAliProd, while the quantity comes
            // from Prod_CofinsQ_QuantBCProd.
            CONFIN.vAliqProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsQ_ValorAliProd, _decimal2casas, '.');
            CONFIN.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Cofins_Valor, _decimal2casas, '.');

            return CONFIN;
        }

        /// <summary>
        /// Builds COFINSNT, which carries only the CST.
        /// </summary>
        private object CriarTag_COFINSNT_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSCOFINSNT CONFIN = new TNFeInfNFeDetImpostoCOFINSCOFINSNT();

            string itemCofins = string.Format("Item{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            CONFIN.CST = (TNFeInfNFeDetImpostoCOFINSCOFINSNTCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSNTCST), itemCofins);

            return CONFIN;
        }

        /// <summary>
        /// Builds COFINSOutr with the same value and element-name pairing as PISOutr, but with
        /// ItemsChoiceType3 in place of ItemsChoiceType1.
        /// </summary>
        private object CriarTag_COFINSOutr_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSCOFINSOutr CONFIN = new TNFeInfNFeDetImpostoCOFINSCOFINSOutr();

            string itemCofins = string.Format("Item{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            CONFIN.CST = (TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST), itemCofins);
            CONFIN.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Cofins_Valor, _decimal2casas, '.');

            IList<string> lstString = new List<string>();
            IList<ItemsChoiceType3> lstEnums = new List<ItemsChoiceType3>();

            // vBC is added before pCOFINS, and the element names follow the same order so that
            // each value stays at the same index as its name.
            lstString.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsOut_ValorBC, _decimal2casas, '.'));
            lstEnums.Add(ItemsChoiceType3.vBC);

            lstString.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsOut_PercAliq, _decimal2casas, '.'));
            lstEnums.Add(ItemsChoiceType3.pCOFINS);

            CONFIN.Items = lstString.ToArray();
            CONFIN.ItemsElementName = lstEnums.ToArray();

            return CONFIN;
        }

        /// <summary>
        /// Returns null rather than an empty array when the item has no traceability entries;
        /// otherwise it returns one rastro element per entry, in list order.
        /// </summary>
        private TNFeInfNFeDetProdRastro[] CriarTag_TNFeInfNFeDetProdRastro_4_00(NFeItem nfeItem)
        {
            // Rastreabilidade must not be null, since Count is read before anything else.
            if (nfeItem.Rastreabilidade.Count == 0) return null;
            IList<TNFeInfNFeDetProdRastro> lstList = new List<TNFeInfNFeDetProdRastro>();

            foreach (NFeRastreabilidade item in nfeItem.Rastreabilidade)
            {
                TNFeInfNFeDetProdRastro itemRastro = new TNFeInfNFeDetProdRastro();

                itemRastro.nLote = item.Ras_NumLote;
                // The lot quantity uses _decimal3casas, unlike the money fields, which use
                // _decimal2casas.
                itemRastro.qLote = ValidarCampo.ValidarCampoDecimal(item.Ras_QtdLote, _decimal3casas, '.');
                // Both dates are written as year-month-day with hyphens, and any time of day is
                // dropped.
                itemRastro.dFab = item.Ras_DataFabricacao.ToString("yyyy-MM-dd");
                itemRastro.dVal = item.Ras_DataValidade.ToString("yyyy-MM-dd");
                // cAgreg is set only for a positive code, so zero or a negative value leaves the
                // element unset.
                if (item.Ras_CodigoAgregacao > 0)
                    itemRastro.cAgreg = Convert.ToString(item.Ras_CodigoAgregacao);

                lstList.Add(itemRastro);
            }

            return lstList.ToArray();
        }

        /// <summary>
        /// Adds one med element per usable medicine entry to prod.Items and returns nothing; it
        /// returns at once when Medicamentos is empty.
        /// </summary>
        private void CriarTag_TNFeInfNFeDetProdMed_4_00(TNFeInfNFeDetProd prod, NFeItem nfeItem)
        {
            if (nfeItem.Medicamentos.Count == 0) return;
            IList<TNFeInfNFeDetProdMed> lstItems = new List<TNFeInfNFeDetProdMed>();

            foreach (NFeMedicamento item in nfeItem.Medicamentos)
            {
                TNFeInfNFeDetProdMed medicamento = new TNFeInfNFeDetProdMed();

                //O preenchimento do campo cProdANVISA ou xMotivoIsencao é obrigatório.
                if (string.IsNullOrEmpty(item.Med_ProdutoAnvisa) && string.IsNullOrEmpty(item.Med_MotivoIsencaoAnvisa))
                    continue;

                // A non-empty exemption reason takes precedence: cProdANVISA then becomes
                // "ISENTO", even if a registration number was also given.
                string prodAnvisa = item.Med_ProdutoAnvisa;
                if (!string.IsNullOrEmpty(item.Med_MotivoIsencaoAnvisa))
                    prodAnvisa = "ISENTO";

                // Only non-exempt entries have their length checked; a 12-character number throws,
                // while 13 or more characters pass, and the message names the product code.
                if (!prodAnvisa.Equals("ISENTO") && prodAnvisa.Length < 13)
                    throw new Exception("O número de registro na Anvisa informado no produto [" + nfeItem.Prod_Codigo.ToString() + "] é inválido. Ele deve possuir 13 caracteres!");

                medicamento.cProdANVISA = prodAnvisa;
                if (!string.IsNullOrEmpty(item.Med_MotivoIsencaoAnvisa))
                    medicamento.xMotivoIsencao = item.Med_MotivoIsencaoAnvisa;

                // vPMC is formatted from the maximum consumer price for exempt and non-exempt
                // entries alike.
                medicamento.vPMC = ValidarCampo.ValidarCampoDecimal(item.Med_PrecoMaxConsumidor, _decimal2casas, '.');

                lstItems.Add(medicamento);
            }

            // A null Items is treated as empty, so the merge below works with either state.
            if (prod.Items == null)
            {
                prod.Items = new List<object>().ToArray();
            }

            // When Items is empty, it is replaced by the medicine array, which may itself be empty
            // if every entry was skipped by the check above.
            if (prod.Items.Length == 0)
            {
                prod.Items = lstItems.ToArray();
            }
            else
            {
                // Existing entries, such as fuel groups added earlier, stay first, and the
                // medicine entries are appended after them.
                List<object> lstMhx = new List<object>();
                lstMhx.AddRange(prod.Items);
                lstMhx.AddRange(lstItems);

                prod.Items = lstMhx.ToArray();
            }

        }

        /// <summary>
        /// Adds one comb element per fuel entry to prod.Items; it returns at once when Combustiveis
        /// is empty and throws on the first entry that fails a check.
        /// </summary>
        private void CriarTag_TNFeInfNFeDetProdComb_4_00(TNFeInfNFeDetProd prod, NFeItem nfeItem)
        {
            if (nfeItem.Combustiveis.Count == 0) return;
            IList<TNFeInfNFeDetProdComb> lstComb = new List<TNFeInfNFeDetProdComb>();

            foreach (NFeCombustivel item in nfeItem.Combustiveis)
            {
                TNFeInfNFeDetProdComb combustivel = new TNFeInfNFeDetProdComb();
                // An ANP code of zero counts as missing and throws before anything is added for
                // the product.
                if (item.Comb_CodigoANP == 0) throw new Exception("Código ANP do combustível não informado!");
                combustivel.cProdANP = item.Comb_CodigoANP.ToString();

                if (string.IsNullOrEmpty(item.Comb_DescricaoANP)) throw new Exception("Descrição ANP do combustível não informado!");
                combustivel.descANP = item.Comb_DescricaoANP.ToString();

                // Each gas percentage is written only when it is positive and uses _decimal4casas;
                // zero leaves the element unset.
                if (item.Comb_PercentualGasGLP > 0)
                    combustivel.pGLP = ValidarCampo.ValidarCampoDecimal(item.Comb_PercentualGasGLP, _decimal4casas, '.');

                if (item.Comb_PercentualGasNatNac > 0)
                    combustivel.pGNn = ValidarCampo.ValidarCampoDecimal(item.Comb_PercentualGasNatNac, _decimal4casas, '.');

                if (item.Comb_PercentualGasNatImp > 0)
                    combustivel.pGNi = ValidarCampo.ValidarCampoDecimal(item.Comb_PercentualGasNatImp, _decimal4casas, '.');

                // vPart is written when positive, or for the one ANP code compared here, in which
                // case even a value of zero is written.
                if (item.Comb_ValorPartida > 0 || item.Comb_CodigoANP.ToString().Equals("210203001"))
                    combustivel.vPart = ValidarCampo.ValidarCampoDecimal(item.Comb_ValorPartida, _decimal2casas, '.');

                if (!string.IsNullOrEmpty(item.Comb_CodigoRegistroCODIF))
                    combustivel.CODIF = item.Comb_CodigoRegistroCODIF;

                // qTemp takes its value from Comb_QuantidadeFaturada and is written only when that
                // value is positive.
                if (item.Comb_QuantidadeFaturada > 0)
                    combustivel.qTemp = ValidarCampo.ValidarCampoDecimal(item.Comb_QuantidadeFaturada, _decimal4casas, '.');

                string ufConExterior = item.Comb_SigraUFConsumo;
                // The UF text must match a TUf member name exactly, since Enum.IsDefined with a
                // string is case-sensitive; any other value throws before the parse.
                if (!System.Enum.IsDefined(typeof(TUf), ufConExterior))
                    throw new Exception("UF do Consumidor do Combustivel inválido!");

                combustivel.UFCons = (TUf)System.Enum.Parse(typeof(TUf), ufConExterior);

                lstComb.Add(combustivel);
            }

            // Uses the same merge as the medicine builder: a null Items becomes empty, an empty
            // Items is replaced, and existing entries are kept ahead of the fuel entries.
            if (prod.Items == null)
            {
                prod.Items = new List<object>().ToArray();
            }

            if (prod.Items.Length == 0)
            {
                prod.Items = lstComb.ToArray();
            }
            else
            {
                List<object> lstMhx = new List<object>();
                lstMhx.AddRange(prod.Items);
                lstMhx.AddRange(lstComb);

                prod.Items = lstMhx.ToArray();
            }
        }

        /// <summary>
        /// Builds the total group from totals already held on the NFe; nothing is summed from the
        /// items here.
        /// </summary>
        private TNFeInfNFeTotal CriarTag_TNFeInfNFeTotal_4_00(NFe nfce)
        {
            TNFeInfNFeTotal nfeTotalDados = new TNFeInfNFeTotal();

            #region TOTAIS NAS INFORMAÇÕES DE PRODUTOS E SERVIÇOS DA NF-e
            TNFeInfNFeTotalICMSTot ICMSTot = new TNFeInfNFeTotalICMSTot();
            // ICMSTot is attached before its fields are filled; because it is the same object, the
            // values set below still appear in nfeTotalDados.
            nfeTotalDados.ICMSTot = ICMSTot;
            // Every ICMSTot field is written, zero included, each formatted with _decimal2casas.
            ICMSTot.vBC = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalBaseCalculo, _decimal2casas, '.');
            ICMSTot.vICMS = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotal, _decimal2casas, '.');
            ICMSTot.vICMSDeson = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalDesonerado, _decimal2casas, '.');
            ICMSTot.vFCP = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalFCP, _decimal2casas, '.');
            ICMSTot.vBCST = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorBCST, _decimal2casas, '.');
            ICMSTot.vST = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalST, _decimal2casas, '.');
            ICMSTot.vFCPST = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalFCPST, _decimal2casas, '.');
            ICMSTot.vFCPSTRet = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalFCPSTRet, _decimal2casas, '.');
            ICMSTot.vProd = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalProdServicos, _decimal2casas, '.');
            ICMSTot.vFrete = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalFrete, _decimal2casas, '.');
            ICMSTot.vSeg = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalSeguro, _decimal2casas, '.');
            ICMSTot.vDesc = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalDesconto, _decimal2casas, '.');
            ICMSTot.vII = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalImpostoImportacao, _decimal2casas, '.');
            ICMSTot.vIPI = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalIPI, _decimal2casas, '.');
            ICMSTot.vIPIDevol = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalIPIDevolvido, _decimal2casas, '.');
            ICMSTot.vPIS = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalPIS, _decimal2casas, '.');
            ICMSTot.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalCOFINS, _decimal2casas, '.');
            ICMSTot.vOutro = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalOutro, _decimal2casas, '.');
            ICMSTot.vNF = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorNF, _decimal2casas, '.');
            ICMSTot.vSeg = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalSeguro, _decimal2casas, '.');

            //INFORMAÇÕES DE TOTAL DE ISSQN
            if (nfce.Issqn_ValorTotal > 0)
            {
                // ISSQNtot is created only when the ISSQN total is above zero; otherwise
                // nfeTotalDados.ISSQNtot is left unset.
                TNFeInfNFeTotalISSQNtot ISSQNtot = new TNFeInfNFeTotalISSQNtot();
                nfeTotalDados.ISSQNtot = ISSQNtot;
                ISSQNtot.vBC = ValidarCampo.ValidarCampoDecimal(nfce.Issqn_ValorTotalBaseCalculo, _decimal2casas, '.');
                ISSQNtot.vServ = ValidarCampo.ValidarCampoDecimal(nfce.Issqn_ValorTotalBaseCalculo, _decimal2casas, '.');
                ISSQNtot.vISS = ValidarCampo.ValidarCampoDecimal(nfce.Issqn_ValorTotal, _decimal2casas, '.');

                // Both vPIS and vCOFINS depend on the PIS total, so a positive COFINS total with a
                // zero PIS total is not written.
                if (nfce.Issqn_ValorTotalPIS > 0)
                {
                    ISSQNtot.vPIS = ValidarCampo.ValidarCampoDecimal(nfce.Issqn_ValorTotalPIS, _decimal2casas, '.');
                    ISSQNtot.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfce.Issqn_ValorTotalCOFINS, _decimal2casas, '.');
                }

                // The competence date is written as year-month-day, in the same format as the
                // traceability dates.
                ISSQNtot.dCompet = nfce.Issqn_DataServico.ToString("yyyy-MM-dd");
            }
            #endregion

            return nfeTotalDados;
        }

        #endregion
    }
}
