/*
 * Builds the IPI, PIS and COFINS tax groups of one invoice item for layout 4.00, each method
 * reading its values from an NFeItem and returning the filled schema object as object. Every group
 * with a CST turns the item's code into an enum member name of the form "ItemNN", checks that this
 * group's CST enum defines it, and throws otherwise, so a code that is valid for one group is
 * rejected by another. Amounts pass through ValidarCampo.ValidarCampoDecimal with _decimal2casas
 * and a '.' separator before being stored as strings. Groups with a choice of elements fill two
 * arrays in step: one with values, one naming each value.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00;
using Jalritor.NF_e.UtilNFe;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;

namespace Jalritor.NF_e
{
    public partial class EnvioNFe
    {
        #region IPI
        /// <summary>
        /// Cria a tag IPItrib para o sistema tributário 'Tributada' (v4.00)
        /// </summary>
        private object CriarTag_IPITrib_4_00(NFeItem nfeItem)
        {
            TIpiIPITrib iPITrib = new TIpiIPITrib();
            // The enum members are named with a fixed "Item" prefix and a two-digit code, so 0
            // becomes "Item00" and 50 stays "Item50"; PadLeft only pads, so a code such as 123
            // gives "Item123", which no member matches.
            string preCST = $"Item{nfeItem.Prod_IpiCST.ToString().PadLeft(2, '0')}";
            // IsDefined matches the exact member name, so an unknown code is reported with a
            // tax-specific message before Enum.Parse would fail with a generic one.
            if (!Enum.IsDefined(typeof(TIpiIPITribCST), preCST)) throw new Exception("CST do IPI inválido!");
            iPITrib.CST = (TIpiIPITribCST)Enum.Parse(typeof(TIpiIPITribCST), preCST);
            iPITrib.vIPI = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiValor, _decimal2casas, '.');
            // The two lists are paired by index: the name at position i tells which element the
            // value at position i is, so adds must stay in matching order.
            IList<string> items_ipTrib = new List<string>();
            IList<ItemsChoiceType> itemsName_ipTrib = new List<ItemsChoiceType>();

            // Both the base (vBC) and the rate (pIPI) are always added, so this group is always
            // emitted in its base-and-rate form, never in a per-unit form.
            items_ipTrib.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiValorBC, _decimal2casas, '.'));
            itemsName_ipTrib.Add(ItemsChoiceType.vBC);
            items_ipTrib.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiAliquota, _decimal2casas, '.'));
            itemsName_ipTrib.Add(ItemsChoiceType.pIPI);

            iPITrib.Items = items_ipTrib.ToArray();
            iPITrib.ItemsElementName = itemsName_ipTrib.ToArray();

            return iPITrib;
        }
        /// <summary>
        /// Cria a tag IPINT para o sistema tributário 'Não tributado' (v4.00)
        /// </summary>
        private object CriarTag_IPIINT_4_00(NFeItem nfeItem)
        {
            // The non-taxed IPI group holds only the CST; no amounts are read from the item.
            TIpiIPINT iPINT = new TIpiIPINT();
            string preCST = $"Item{nfeItem.Prod_IpiCST.ToString().PadLeft(2, '0')}";
            if (!Enum.IsDefined(typeof(TIpiIPINTCST), preCST)) throw new Exception("CST do IPI inválido!");
            iPINT.CST = (TIpiIPINTCST)Enum.Parse(typeof(TIpiIPINTCST), preCST);
            return iPINT;
        }
        #endregion IPI
        #region PIS
        /// <summary>
        /// Builds the PIS group taxed by rate: base, percentage and value, each formatted the same
        /// way as the IPI amounts.
        /// </summary>
        private object CriarTag_PISAliq_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISPISAliq PISAliq = new TNFeInfNFeDetImpostoPISPISAliq();
            string preCST = $"Item{nfeItem.Prod_PisCst.ToString().PadLeft(2, '0')}";
            if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoPISPISAliqCST), preCST)) throw new Exception("CST do PIS inválido!");
            PISAliq.CST = (TNFeInfNFeDetImpostoPISPISAliqCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISAliqCST), preCST);

            PISAliq.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisAliq_ValorBC, _decimal2casas, '.');
            PISAliq.pPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisAliq_PercAliquota, _decimal2casas, '.');
            // The PIS value comes from Prod_Pis_Valor, the field also used by the quantity and
            // other-operations groups, so the caller must fill it whichever of those groups is
            // chosen.
            PISAliq.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Pis_Valor, _decimal2casas, '.');

            return PISAliq;
        }
        /// <summary>
        /// Builds the PIS group taxed per unit: quantity sold and value per unit instead of base
        /// and percentage.
        /// </summary>
        private object CriarTag_PISQtde_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISPISQtde PISQtde = new TNFeInfNFeDetImpostoPISPISQtde();
            string preCST = $"Item{nfeItem.Prod_PisCst.ToString().PadLeft(2, '0')}";
            if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoPISPISQtdeCST), preCST)) throw new Exception("CST PIS inválido!");
            PISQtde.CST = (TNFeInfNFeDetImpostoPISPISQtdeCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISQtdeCST), preCST);

            PISQtde.qBCProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisQ_QuantBCProd, _decimal2casas, '.');
            PISQtde.vAliqProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisQ_ValorAliquota, _decimal2casas, '.');
            PISQtde.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Pis_Valor, _decimal2casas, '.');

            return PISQtde;
        }
        /// <summary>
        /// Non-taxed PIS carries only the CST, which must be one of the codes this group's enum
        /// defines.
        /// </summary>
        private object CriarTag_PISNt_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISPISNT PISNt = new TNFeInfNFeDetImpostoPISPISNT();
            string preCST = $"Item{nfeItem.Prod_PisCst.ToString().PadLeft(2, '0')}";
            if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoPISPISNTCST), preCST)) throw new Exception("CST PIS inválido!");
            PISNt.CST = (TNFeInfNFeDetImpostoPISPISNTCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISNTCST), preCST);

            return PISNt;
        }
        /// <summary>
        /// Builds the PIS group for other operations, which holds the value directly and the base
        /// and rate through the paired choice arrays.
        /// </summary>
        private object CriarTag_PISOutr_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISPISOutr PISOutr = new TNFeInfNFeDetImpostoPISPISOutr();
            string preCST = $"Item{nfeItem.Prod_PisCst.ToString().PadLeft(2, '0')}";
            if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoPISPISOutrCST), preCST)) throw new Exception("CST PIS inválido!");
            PISOutr.CST = (TNFeInfNFeDetImpostoPISPISOutrCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISOutrCST), preCST);

            PISOutr.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Pis_Valor, _decimal2casas, '.');

            IList<string> items = new List<string>();
            IList<ItemsChoiceType1> itemsName = new List<ItemsChoiceType1>();

            // Both vBC and pPIS are always added, so the quantity-based choice of this group is
            // never produced here.
            items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisOut_ValorBC, _decimal2casas, '.'));
            itemsName.Add(ItemsChoiceType1.vBC);
            items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisOut_PercAliquota, _decimal2casas, '.'));
            itemsName.Add(ItemsChoiceType1.pPIS);

            PISOutr.Items = items.ToArray();
            PISOutr.ItemsElementName = itemsName.ToArray();

            return PISOutr;
        }
        /// <summary>
        /// The PIS substitution group has no CST, so nothing about the item's CST is checked and
        /// any CST value passes.
        /// </summary>
        private object CriarTag_PISST_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoPISST PISST = new TNFeInfNFeDetImpostoPISST();

            IList<string> items = new List<string>();
            IList<ItemsChoiceType2> itemsName = new List<ItemsChoiceType2>();

            items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisST_ValorBC, _decimal2casas, '.'));
            itemsName.Add(ItemsChoiceType2.vBC);
            items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisST_PercAliquota, _decimal2casas, '.'));
            itemsName.Add(ItemsChoiceType2.pPIS);

            // This value comes from Prod_PisST_Valor, not from Prod_Pis_Valor used by the other
            // PIS groups.
            PISST.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisST_Valor, _decimal2casas, '.');
            
            PISST.Items = items.ToArray();
            PISST.ItemsElementName = itemsName.ToArray();

            return PISST;
        }
        #endregion PIS
        #region COFINS
        /// <summary>
        /// Builds the COFINS group taxed by rate, mirroring the PIS rate group but reading the
        /// Cofins fields and the COFINS CST enum.
        /// </summary>
        private object CriarTag_COFINSAliq_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSCOFINSAliq COFINSAliq = new TNFeInfNFeDetImpostoCOFINSCOFINSAliq();
            string preCST = $"Item{nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0')}";
            if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST), preCST)) throw new Exception("CST COFINS inválido!");
            COFINSAliq.CST = (TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST), preCST);

            COFINSAliq.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsAliq_ValorBC, _decimal2casas, '.');
            COFINSAliq.pCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsAliq_PercAliquota, _decimal2casas, '.');
            COFINSAliq.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Cofins_Valor, _decimal2casas, '.');

            return COFINSAliq;
        }
        /// <summary>
        /// Builds COFINSQtde, where COFINS is a value per quantity sold. Throws if the CST is not
        /// this group's code.
        /// </summary>
        private object CriarTag_COFINSQtde_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSCOFINSQtde COFINSQtde = new TNFeInfNFeDetImpostoCOFINSCOFINSQtde();
            string preCST = $"Item{nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0')}";
            if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST), preCST)) throw new Exception("CST COFINS inválido!");
            COFINSQtde.CST = (TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST), preCST);

            // The per-unit figures come from Prod_CofinsQ_QuantBCProd and
            // Prod_CofinsQ_ValorAliProd, while the value is the shared Prod_Cofins_Valor.
            COFINSQtde.qBCProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsQ_QuantBCProd, _decimal2casas, '.');
            COFINSQtde.vAliqProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsQ_ValorAliProd, _decimal2casas, '.');
            COFINSQtde.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Cofins_Valor, _decimal2casas, '.');

            return COFINSQtde;
        }
        private object CriarTag_COFINSNT_4_00(NFeItem nfeItem)
        {
            // Non-taxed COFINS carries only the CST, checked against this group's enum.
            TNFeInfNFeDetImpostoCOFINSCOFINSNT COFINSNt = new TNFeInfNFeDetImpostoCOFINSCOFINSNT();
            string preCST = $"Item{nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0')}";
            if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSNTCST), preCST)) throw new Exception("CST COFINS inválido!");
            COFINSNt.CST = (TNFeInfNFeDetImpostoCOFINSCOFINSNTCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSNTCST), preCST);

            return COFINSNt;
        }
        /// <summary>
        /// Builds the COFINS group for other operations: value set directly, base and rate through
        /// paired arrays.
        /// </summary>
        private object CriarTag_COFINSOutr_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSCOFINSOutr COFINSOutr = new TNFeInfNFeDetImpostoCOFINSCOFINSOutr();
            string preCST = $"Item{nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0')}";
            if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST), preCST)) throw new Exception("CST COFINS inválido!");
            COFINSOutr.CST = (TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST), preCST);

            COFINSOutr.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Cofins_Valor, _decimal2casas, '.');

            IList<string> items = new List<string>();
            IList<ItemsChoiceType3> itemsName = new List<ItemsChoiceType3>();

            // Base and percentage are always added together, in this order, with names at matching
            // positions.
            items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsOut_ValorBC, _decimal2casas, '.'));
            itemsName.Add(ItemsChoiceType3.vBC);
            items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsOut_PercAliq, _decimal2casas, '.'));
            itemsName.Add(ItemsChoiceType3.pCOFINS);

            COFINSOutr.Items = items.ToArray();
            COFINSOutr.ItemsElementName = itemsName.ToArray();

            return COFINSOutr;
        }
        /// <summary>
        /// The COFINS substitution group has no CST, so only the amounts are filled.
        /// </summary>
        private object CriarTag_COFINSST_4_00(NFeItem nfeItem)
        {
            TNFeInfNFeDetImpostoCOFINSST COFINSST = new TNFeInfNFeDetImpostoCOFINSST();
            // The value is read from Prod_CofinsST_Valor, separate from the Prod_Cofins_Valor used
            // by the other COFINS groups.
            COFINSST.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsST_Valor, _decimal2casas, '.');
            IList<string> items = new List<string>();
            IList<ItemsChoiceType4> itemsName = new List<ItemsChoiceType4>();

            // As in the PIS substitution group, both base and rate are always added, so the
            // per-unit choice is not produced.
            items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsST_ValorBC, _decimal2casas, '.'));
            itemsName.Add(ItemsChoiceType4.vBC);
            items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsST_PercAliquota, _decimal2casas, '.'));
            itemsName.Add(ItemsChoiceType4.pCOFINS);

            COFINSST.Items = items.ToArray();
            COFINSST.ItemsElementName = itemsName.ToArray();

            return COFINSST;
        }
        #endregion COFINS
    }
}
