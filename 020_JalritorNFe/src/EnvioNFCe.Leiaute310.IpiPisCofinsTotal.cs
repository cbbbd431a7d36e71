/*
 * Builds the tax groups of one invoice item and the invoice totals group for an NFC-e, as objects
 * of the leiaute 3.10 schema types. Each item builder reads one NFeItem and turns its numeric CST
 * code into a schema enum member named "Item" plus the code, found with Enum.Parse. Amounts pass
 * through ValidarCampo.ValidarCampoDecimal with the _decimal2casas setting and '.' as the decimal
 * separator, and the results are stored as strings. Groups that allow a choice of elements store
 * their values in parallel Items and ItemsElementName arrays. The totals builder reads finished
 * totals from the NFe and does not sum the items.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas.leiauteNFe_v3_10;
using Jalritor.NF_e.UtilNFe;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.NF_e
{
    public partial class EnvioNFCe
    {
        #region Criacao de Tags
        /// <summary>
        /// Builds the taxed IPI group: a CST, the IPI amount, and a choice pair holding the base
        /// and the rate.
        /// </summary>
        private object CriarTag_IPITrib(NFeItem nfeItem)
        {
            TIpiIPITrib Ipitrib = new TIpiIPITrib();
            // The padded code text is added after "Item", and Enum.Parse looks up the member with
            // that exact name; it throws ArgumentException when no member matches, so that item's
            // tag is not built.
            string strTituloElemento = string.Format("Item{0}", nfeItem.Prod_IpiCST.ToString().PadRight(2, '0'));
            Ipitrib.CST = ((TIpiIPITribCST)Enum.Parse(typeof(TIpiIPITribCST), strTituloElemento));
            // Valor do IPI
            Ipitrib.vIPI = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiValor, _decimal2casas, '.');
            // Informa Valor Base Calculo e Aliquota
            IList<string> strItems = new List<string>();
            // Items and ItemsElementName are parallel: the name at index i labels the value at
            // index i, so both lists must be filled in the same order.
            IList<ItemsChoiceType> strItemsName = new List<ItemsChoiceType>();

            // vBC goes in first and pIPI second in both lists, so each value keeps the element
            // name that matches it.
            strItems.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiValorBC, _decimal2casas, '.'));
            strItemsName.Add(ItemsChoiceType.vBC);
            strItems.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiAliquota, _decimal2casas, '.'));
            strItemsName.Add(ItemsChoiceType.pIPI);

            // Both arrays are taken from lists of the same length, two entries each, so their
            // indexes stay matched.
            Ipitrib.Items = strItems.ToArray();
            Ipitrib.ItemsElementName = strItemsName.ToArray();
            return Ipitrib;
        }

        /// <summary>
        /// Builds the IPI group for items that are not taxed, which holds only the CST and no
        /// amounts.
        /// </summary>
        private object CriarTag_IPIINT(NFeItem nfeItem)
        {
            TIpiIPINT Ipint = new TIpiIPINT();
            // Example: a CST of 3 gives "3", PadLeft makes it "03", and the lookup name becomes
            // "Item03"; a code that already has two digits is left as is.
            string strTituloElemento = string.Format("Item{0}", nfeItem.Prod_IpiCST.ToString().PadLeft(2, '0'));
            Ipint.CST = ((TIpiIPINTCST)Enum.Parse(typeof(TIpiIPINTCST), strTituloElemento));
            return Ipint;
        }

        /// <summary>
        /// Builds the PIS group charged as a percentage, with the base, the rate and the PIS amount
        /// each in its own field rather than in a choice array.
        /// </summary>
        private object CriarTag_PISAliq(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISPISAliq PisAliq = new TNFeInfNFeDetImpostoPISPISAliq();
            string strTituloElemento = string.Format("Item{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            PisAliq.CST = ((TNFeInfNFeDetImpostoPISPISAliqCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISAliqCST), strTituloElemento));
            // - Base Calculo Pis
            PisAliq.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisAliq_ValorBC, _decimal2casas, '.');
            // - Percentual Aliquota Pis
            PisAliq.pPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisAliq_PercAliquota, _decimal2casas, '.');
            // - Valor do Pis
            PisAliq.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Pis_Valor, _decimal2casas, '.');

            return PisAliq;
        }

        /// <summary>
        /// Builds the PIS group charged per quantity, with a quantity base and an amount per unit
        /// instead of a base and a percentage.
        /// </summary>
        private object CriarTag_PISQtde(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISPISQtde PisQtde = new TNFeInfNFeDetImpostoPISPISQtde();
            string strTituloElemento = string.Format("Item{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            PisQtde.CST = ((TNFeInfNFeDetImpostoPISPISQtdeCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISQtdeCST), strTituloElemento));
            // - Base Calculo PIS Quant
            PisQtde.qBCProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisQ_QuantBCProd, _decimal2casas, '.');
            // - Aliquota PIS em $$ por Aliquota
            PisQtde.vAliqProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisQ_ValorAliquota, _decimal2casas, '.');
            // - Valor do Pis
            PisQtde.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Pis_Valor, _decimal2casas, '.');

            return PisQtde;
        }

        /// <summary>
        /// Builds the PIS group for codes that carry no amounts; only the CST is set.
        /// </summary>
        private object CriarTag_PISNt(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISPISNT PisNt = new TNFeInfNFeDetImpostoPISPISNT();
            string strTituloElemento = string.Format("Item{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            PisNt.CST = ((TNFeInfNFeDetImpostoPISPISNTCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISNTCST), strTituloElemento));

            return PisNt;
        }

        /// <summary>
        /// Builds the catch-all PIS group, where the base and the rate go into the choice arrays
        /// and vPIS is a plain field.
        /// </summary>
        private object CriarTag_PISOutr(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISPISOutr PisOutro = new TNFeInfNFeDetImpostoPISPISOutr();
            string strTituloElemento = string.Format("Item{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            PisOutro.CST = ((TNFeInfNFeDetImpostoPISPISOutrCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISOutrCST), strTituloElemento));
            IList<string> strItems = new List<string>();
            IList<ItemsChoiceType1> strItemsName = new List<ItemsChoiceType1>();

            strItems.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisOut_ValorBC, _decimal2casas, '.'));
            strItemsName.Add(ItemsChoiceType1.vBC);
            strItems.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisOut_PercAliquota, _decimal2casas, '.'));
            strItemsName.Add(ItemsChoiceType1.pPIS);

            // vPIS is set outside the choice arrays, so it is written whatever the Items contain.
            PisOutro.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Pis_Valor, _decimal2casas, '.');
            PisOutro.Items = strItems.ToArray();
            PisOutro.ItemsElementName = strItemsName.ToArray();

            return PisOutro;
        }

        /// <summary>
        /// Builds the PIS substitution group, which has no CST and reads only the Prod_PisST_
        /// fields, including its own amount instead of Prod_Pis_Valor.
        /// </summary>
        private object CriarTag_PISST(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISST PisST = new TNFeInfNFeDetImpostoPISST();

            IList<string> strItems = new List<string>();
            IList<ItemsChoiceType2> strItemsName = new List<ItemsChoiceType2>();

            // Pairs go in as vBC and then pPIS, using ItemsChoiceType2, which is a separate enum
            // from the one used by the PIS catch-all group.
            strItems.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisST_ValorBC, _decimal2casas, '.'));
            strItemsName.Add(ItemsChoiceType2.vBC);
            strItems.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisST_PercAliquota, _decimal2casas, '.'));
            strItemsName.Add(ItemsChoiceType2.pPIS);

            PisST.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisST_Valor, _decimal2casas, '.');

            PisST.Items = strItems.ToArray();
            PisST.ItemsElementName = strItemsName.ToArray();

            return PisST;
        }

        /// <summary>
        /// Builds the COFINS group charged as a percentage in the same way as the PIS percentage
        /// group, reading the Prod_Cofins fields.
        /// </summary>
        private object CriarTag_COFINSAliq(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSCOFINSAliq CofinsAliq = new TNFeInfNFeDetImpostoCOFINSCOFINSAliq();
            string strTituloElemento = string.Format("Item{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            CofinsAliq.CST = ((TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST), strTituloElemento));
            // - Base Calculo COFINS
            CofinsAliq.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsAliq_ValorBC, _decimal2casas, '.');
            // - Percentual Aliquota COFINS
            CofinsAliq.pCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsAliq_PercAliquota, _decimal2casas, '.');
            // - Valor do COFINS
            CofinsAliq.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Cofins_Valor, _decimal2casas, '.');

            return CofinsAliq;
        }

        /// <summary>
        /// Builds the COFINS group charged per quantity. It carries a quantity base and an amount
        /// per unit instead of a percentage.
        /// </summary>
        private object CriarTag_COFINSQtde(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSCOFINSQtde CofinsQtde = new TNFeInfNFeDetImpostoCOFINSCOFINSQtde();
            string strTituloElemento = string.Format("Item{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            // Uses the same "Item" plus two-digit lookup as the other builders, against the enum
            // for this COFINS group.
            CofinsQtde.CST = ((TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST), strTituloElemento));
            // - Base Calculo COFINS Quant
            CofinsQtde.qBCProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsQ_QuantBCProd, _decimal2casas, '.');
            // - Aliquota COFINS em $$ por produto
            CofinsQtde.vAliqProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsQ_ValorAliProd, _decimal2casas, '.');
            // - Valor do COFINS
            CofinsQtde.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Cofins_Valor, _decimal2casas, '.');

            return CofinsQtde;
        }

        /// <summary>
        /// Builds the COFINS group for codes that carry no amounts; only the CST is set.
        /// </summary>
        private object CriarTag_COFINSNT(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSCOFINSNT CofinsNT = new TNFeInfNFeDetImpostoCOFINSCOFINSNT();
            string strTituloElemento = string.Format("Item{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            CofinsNT.CST = ((TNFeInfNFeDetImpostoCOFINSCOFINSNTCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSNTCST), strTituloElemento));
            return CofinsNT;
        }

        /// <summary>
        /// Builds the catch-all COFINS group: base and rate go in the choice arrays labelled with
        /// ItemsChoiceType3, and vCOFINS is a plain field.
        /// </summary>
        private object CriarTag_COFINSOutr(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSCOFINSOutr CofinsOutr = new TNFeInfNFeDetImpostoCOFINSCOFINSOutr();
            string strTituloElemento = string.Format("Item{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            CofinsOutr.CST = ((TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST), strTituloElemento));

            IList<string> strItems = new List<string>();
            IList<ItemsChoiceType3> strItemsName = new List<ItemsChoiceType3>();

            // vBC is added first and pCOFINS second in both lists, so the labels line up with the
            // values.
            strItems.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsOut_ValorBC, _decimal2casas, '.'));
            strItemsName.Add(ItemsChoiceType3.vBC);
            strItems.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsOut_PercAliq, _decimal2casas, '.'));
            strItemsName.Add(ItemsChoiceType3.pCOFINS);

            CofinsOutr.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Cofins_Valor, _decimal2casas, '.');

            CofinsOutr.Items = strItems.ToArray();
            CofinsOutr.ItemsElementName = strItemsName.ToArray();

            return CofinsOutr;
        }

        /// <summary>
        /// Builds the COFINS substitution group, which has no CST and reads only the Prod_CofinsST_
        /// fields, including its own amount.
        /// </summary>
        private object CriarTag_COFINSST(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSST CofinsST = new TNFeInfNFeDetImpostoCOFINSST();

            IList<string> strItems = new List<string>();
            IList<ItemsChoiceType4> strItemsName = new List<ItemsChoiceType4>();

            strItems.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsST_ValorBC, _decimal2casas, '.'));
            strItemsName.Add(ItemsChoiceType4.vBC);
            strItems.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsST_PercAliquota, _decimal2casas, '.'));
            strItemsName.Add(ItemsChoiceType4.pCOFINS);

            CofinsST.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsST_Valor, _decimal2casas, '.');

            CofinsST.Items = strItems.ToArray();
            CofinsST.ItemsElementName = strItemsName.ToArray();

            return CofinsST;
        }
        /// <summary>
        /// Fills the totals group from values already stored on the NFe: the ICMS totals every
        /// time, and the ISSQN totals only when there is an ISSQN amount.
        /// </summary>
        private TNFeInfNFeTotal CriarTag_TNFeInfNFeTotal(NFe nfce)
        {
            TNFeInfNFeTotal Total = new TNFeInfNFeTotal();
            TNFeInfNFeTotalICMSTot ICMSTot = new TNFeInfNFeTotalICMSTot();
            // - TAG Totais do ICMS
            Total.ICMSTot = ICMSTot;
            // Each total is copied one to one from its NFe field; nothing here checks that vNF
            // agrees with the other totals.
            ICMSTot.vBC = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalBaseCalculo, _decimal2casas, '.');
            ICMSTot.vICMS = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotal, _decimal2casas, '.');
            ICMSTot.vBCST = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorBCST, _decimal2casas, '.');
            ICMSTot.vST = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalST, _decimal2casas, '.');
            ICMSTot.vICMSDeson = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalDesonerado, _decimal2casas, '.');
            ICMSTot.vProd = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalProdServicos, _decimal2casas, '.');
            ICMSTot.vFrete = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalFrete, _decimal2casas, '.');
            ICMSTot.vSeg = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalSeguro, _decimal2casas, '.');
            ICMSTot.vDesc = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalDesconto, _decimal2casas, '.');
            ICMSTot.vII = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalImpostoImportacao, _decimal2casas, '.');
            ICMSTot.vIPI = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalIPI, _decimal2casas, '.');
            ICMSTot.vPIS = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalPIS, _decimal2casas, '.');
            ICMSTot.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalCOFINS, _decimal2casas, '.');
            ICMSTot.vOutro = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorTotalOutro, _decimal2casas, '.');
            ICMSTot.vNF = ValidarCampo.ValidarCampoDecimal(nfce.Icms_ValorNF, _decimal2casas, '.');

            // TAG Totais do ISSQN

            if (nfce.Issqn_ValorTotal > 0)
            {
                // This block runs only when Issqn_ValorTotal is above zero; otherwise
                // Total.ISSQNtot is never assigned.
                TNFeInfNFeTotalISSQNtot ISSQNtot = new TNFeInfNFeTotalISSQNtot();
                Total.ISSQNtot = ISSQNtot;
                ISSQNtot.vBC = ValidarCampo.ValidarCampoDecimal(nfce.Issqn_ValorTotalBaseCalculo, _decimal2casas, '.');
                // vServ is filled from Issqn_ValorTotalBaseCalculo, the same source used for vBC
                // just above.
                ISSQNtot.vServ = ValidarCampo.ValidarCampoDecimal(nfce.Issqn_ValorTotalBaseCalculo, _decimal2casas, '.');
                ISSQNtot.vISS = ValidarCampo.ValidarCampoDecimal(nfce.Issqn_ValorTotal, _decimal2casas, '.');
                // PIS and COFINS inside the ISSQN totals are both set only when the ISSQN PIS
                // total is above zero, so a COFINS total alone is not written.
                if (nfce.Issqn_ValorTotalPIS > 0)
                {
                    ISSQNtot.vPIS = ValidarCampo.ValidarCampoDecimal(nfce.Issqn_ValorTotalPIS, _decimal2casas, '.');
                    ISSQNtot.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfce.Issqn_ValorTotalCOFINS, _decimal2casas, '.');
                }
                // The date is written as a four-digit year, then a two-digit month and a two-digit
                // day, joined by hyphens.
                ISSQNtot.dCompet = nfce.Issqn_DataServico.ToString("yyyy-MM-dd");
            }

            // The caller gets ICMSTot filled in all cases and ISSQNtot only when the ISSQN check
            // above was met.
            return Total;
        }

        #endregion Criacao de Tags
    }
}
