/*
 * Builds the IPI, PIS and COFINS tax groups of an NF-e item and the invoice totals block as
 * objects of the layout 3.10 schema classes, ready for XML serialization. Each item builder reads
 * fields of one NFeItem, turns the numeric tax situation code into an enum member named "Item"
 * plus the code, and passes every amount through ValidarCampo.ValidarCampoDecimal with the shared
 * _decimal2casas setting and a period as separator. Several groups use the serializer's choice
 * pattern, where parallel Items and ItemsElementName arrays say which element each value becomes.
 * The methods only read _decimal2casas besides their argument, so they need no call order. The
 * totals builder always fills ICMSTot and adds the ISSQN and retention blocks only when their
 * trigger amounts are positive.
 */
using System.Linq;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas.leiauteNFe_v3_10;
using TIpiIPITrib =
  Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TIpiIPITrib;
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using Jalritor.NF_e.UtilNFe;

namespace Jalritor.NF_e
{
  public partial class EnvioNFe
  {
    /// <summary>
    /// Builds the taxed IPI group: the CST, the IPI value, and a value base plus percentage pair
    /// written through the choice arrays.
    /// </summary>
    private object CriarTag_IPITrib(NFeItem nfeItem)
    {
      TIpiIPITrib ipiIpiTrib = new TIpiIPITrib();
      string CSTString = string.Format("Item{0}", nfeItem.Prod_IpiCST.ToString().PadRight(2, '0'));
      // Enum.Parse throws ArgumentException when the built name matches no member of
      // TIpiIPITribCST, so an unsupported CST stops the whole build here rather than producing an
      // invalid tag.
      ipiIpiTrib.CST = (TIpiIPITribCST)System.Enum.Parse(typeof(TIpiIPITribCST), CSTString);
      ipiIpiTrib.vIPI = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiValor, _decimal2casas, '.');

      // Items and ItemsElementName are parallel: the entry at each index of ItemsElementName names
      // the element under which the Items entry at the same index is serialized. Each Add to one
      // list is followed by the matching Add to the other, so both stay the same length and in
      // step.
      IList<string> Items = new List<string>();
      IList<ItemsChoiceType> ItemsElementName = new List<ItemsChoiceType>();
      Items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiValorBC, _decimal2casas, '.'));
      ItemsElementName.Add(ItemsChoiceType.vBC);
      Items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiAliquota, _decimal2casas, '.'));
      ItemsElementName.Add(ItemsChoiceType.pIPI);
      ipiIpiTrib.Items = Items.ToArray();
      ipiIpiTrib.ItemsElementName = ItemsElementName.ToArray();

      return ipiIpiTrib;
    }

    /// <summary>
    /// Builds the non-taxed IPI group, which carries only the CST and no amounts.
    /// </summary>
    private object CriarTag_IPIINT(NFeItem nfeItem)
    {
      TIpiIPINT ipiIpint = new TIpiIPINT();
      // PadLeft makes a one-digit code two characters wide, so a CST of 3 becomes "03" and the
      // parsed name "Item03"; codes of two or more digits pass through unchanged.
      string CSTString = string.Format("Item{0}", nfeItem.Prod_IpiCST.ToString().PadLeft(2, '0'));
      ipiIpint.CST = (TIpiIPINTCST)System.Enum.Parse(typeof(TIpiIPINTCST), CSTString);
      return ipiIpint;
    }
    /// <summary>
    /// Builds the PIS group charged as a percentage of a value base, with base, rate and value as
    /// separate fields and no choice arrays.
    /// </summary>
    private object CriarTag_PISAliq(NFeItem nfeItem)
    {
      TNFeInfNFeDetImpostoPISPISAliq pisPisAliq = new TNFeInfNFeDetImpostoPISPISAliq();
      string CSTString = string.Format("Item{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
      pisPisAliq.CST = (TNFeInfNFeDetImpostoPISPISAliqCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISAliqCST), CSTString);
      // Each amount goes through ValidarCampoDecimal with the same two-decimals setting and a
      // period separator, the form used for every amount in this file.
      pisPisAliq.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisAliq_ValorBC, _decimal2casas, '.');
      pisPisAliq.pPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisAliq_PercAliquota, _decimal2casas, '.');
      pisPisAliq.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Pis_Valor, _decimal2casas, '.');
      return pisPisAliq;
    }
    /// <summary>
    /// Builds the PIS group charged per unit, where a quantity base and a per-unit value replace
    /// the value base and percentage of the rate-based variant.
    /// </summary>
    private object CriarTag_PISQtde(NFeItem nfeItem)
    {
      TNFeInfNFeDetImpostoPISPISQtde pisPisQtde = new TNFeInfNFeDetImpostoPISPISQtde();
      // Same code-to-enum step as the other PIS builders; only the enum type differs, so each
      // variant accepts only the codes its own enum defines.
      string CSTString = string.Format("Item{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
      pisPisQtde.CST = (TNFeInfNFeDetImpostoPISPISQtdeCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISQtdeCST), CSTString);
      pisPisQtde.qBCProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisQ_QuantBCProd, _decimal2casas, '.');
      pisPisQtde.vAliqProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisQ_ValorAliquota, _decimal2casas, '.');
      pisPisQtde.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Pis_Valor, _decimal2casas, '.');
      return pisPisQtde;
    }
    /// <summary>
    /// Builds the non-taxed PIS group, holding only the CST.
    /// </summary>
    private object CriarTag_PISNt(NFeItem nfeItem)
    {
      TNFeInfNFeDetImpostoPISPISNT pisPisNt = new TNFeInfNFeDetImpostoPISPISNT();
      string CSTString = string.Format("Item{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
      pisPisNt.CST = (TNFeInfNFeDetImpostoPISPISNTCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISNTCST), CSTString);
      return pisPisNt;
    }
    /// <summary>
    /// Builds the "other" PIS group; its base and rate go into the choice arrays, while the PIS
    /// value is a plain field set directly.
    /// </summary>
    private object CriarTag_PISOutr(NFeItem nfeItem)
    {
      TNFeInfNFeDetImpostoPISPISOutr pisPisOut = new TNFeInfNFeDetImpostoPISPISOutr();
      string CSTString = string.Format("Item{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
      pisPisOut.CST = (TNFeInfNFeDetImpostoPISPISOutrCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoPISPISOutrCST), CSTString);

      // ItemsChoiceType1 is the choice enum for this group; each group with choice arrays has its
      // own numbered enum, and they are not interchangeable.
      IList<string> Items = new List<string>();
      IList<ItemsChoiceType1> ItemsElementName = new List<ItemsChoiceType1>();
      Items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisOut_ValorBC, _decimal2casas, '.'));
      ItemsElementName.Add(ItemsChoiceType1.vBC);
      Items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisOut_PercAliquota, _decimal2casas, '.'));
      ItemsElementName.Add(ItemsChoiceType1.pPIS);
      // The value comes from Prod_Pis_Valor, the same field the rate-based and per-unit builders
      // use for vPIS.
      pisPisOut.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Pis_Valor, _decimal2casas, '.');
      pisPisOut.Items = Items.ToArray();
      pisPisOut.ItemsElementName = ItemsElementName.ToArray();
      return pisPisOut;
    }
    /// <summary>
    /// Builds the PIS substitution group from the Prod_PisST_ fields; unlike the other PIS builders
    /// it sets no CST.
    /// </summary>
    private object CriarTag_PISST(NFeItem nfeItem)
    {
      TNFeInfNFeDetImpostoPISST pisPisSt = new TNFeInfNFeDetImpostoPISST();

      // Value base then percentage, each paired with its element name at the same index, as in the
      // IPI and "other" PIS builders.
      IList<string> Items = new List<string>();
      IList<ItemsChoiceType2> ItemsElementName = new List<ItemsChoiceType2>();
      Items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisST_ValorBC, _decimal2casas, '.'));
      ItemsElementName.Add(ItemsChoiceType2.vBC);
      Items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisST_PercAliquota, _decimal2casas, '.'));
      ItemsElementName.Add(ItemsChoiceType2.pPIS);
      pisPisSt.vPIS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_PisST_Valor, _decimal2casas, '.');
      pisPisSt.Items = Items.ToArray();
      pisPisSt.ItemsElementName = ItemsElementName.ToArray();
      return pisPisSt;
    }

    /// <summary>
    /// Builds the COFINS group charged as a percentage of a value base, mirroring the rate-based
    /// PIS builder with the Prod_Cofins fields.
    /// </summary>
    private object CriarTag_COFINSAliq(NFeItem nfeItem)
    {
      TNFeInfNFeDetImpostoCOFINSCOFINSAliq cofinsPisAliq = new TNFeInfNFeDetImpostoCOFINSCOFINSAliq();
      string CSTString = string.Format("Item{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
      cofinsPisAliq.CST = (TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST), CSTString);
      cofinsPisAliq.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsAliq_ValorBC, _decimal2casas, '.');
      cofinsPisAliq.pCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsAliq_PercAliquota, _decimal2casas, '.');
      cofinsPisAliq.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Cofins_Valor, _decimal2casas, '.');
      return cofinsPisAliq;
    }
    /// <summary>
    /// COFINS charged per unit: quantity base and per-unit rate in place of a value base and
    /// percentage.
    /// </summary>
    private object CriarTag_COFINSQtde(NFeItem nfeItem)
    {
      TNFeInfNFeDetImpostoCOFINSCOFINSQtde cofinsPisQtde = new TNFeInfNFeDetImpostoCOFINSCOFINSQtde();
      // A COFINS code of 1 becomes "01" and is parsed as the member "Item01"; a code with no
      // member in this enum makes Enum.Parse throw.
      string CSTString = string.Format("Item{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
      cofinsPisQtde.CST = (TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST), CSTString);
      cofinsPisQtde.qBCProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsQ_QuantBCProd, _decimal2casas, '.');
      cofinsPisQtde.vAliqProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsQ_ValorAliProd, _decimal2casas, '.');
      cofinsPisQtde.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Cofins_Valor, _decimal2casas, '.');
      return cofinsPisQtde;
    }
    /// <summary>
    /// Builds the non-taxed COFINS group, holding only the CST.
    /// </summary>
    private object CriarTag_COFINSNT(NFeItem nfeItem)
    {
      TNFeInfNFeDetImpostoCOFINSCOFINSNT cofinsPisNt = new TNFeInfNFeDetImpostoCOFINSCOFINSNT();
      string CSTString = string.Format("Item{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
      cofinsPisNt.CST = (TNFeInfNFeDetImpostoCOFINSCOFINSNTCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSNTCST), CSTString);
      return cofinsPisNt;
    }
    /// <summary>
    /// Builds the "other" COFINS group: CST, value base and percentage in the choice arrays, and
    /// the COFINS value as a plain field.
    /// </summary>
    private object CriarTag_COFINSOutr(NFeItem nfeItem)
    {
      TNFeInfNFeDetImpostoCOFINSCOFINSOutr cofinsPisOut = new TNFeInfNFeDetImpostoCOFINSCOFINSOutr();
      string CSTString = string.Format("Item{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
      cofinsPisOut.CST = (TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST)System.Enum.Parse(typeof(TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST), CSTString);

      // Parallel lists for the choice pattern; the element names come from ItemsChoiceType3, and
      // their order must match the order in which values are added.
      IList<string> Items = new List<string>();
      IList<ItemsChoiceType3> ItemsElementName = new List<ItemsChoiceType3>();
      Items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsOut_ValorBC, _decimal2casas, '.'));
      ItemsElementName.Add(ItemsChoiceType3.vBC);
      Items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsOut_PercAliq, _decimal2casas, '.'));
      ItemsElementName.Add(ItemsChoiceType3.pCOFINS);

      // Shares Prod_Cofins_Valor with the rate-based and per-unit COFINS builders.
      cofinsPisOut.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Cofins_Valor, _decimal2casas, '.');
      cofinsPisOut.Items = Items.ToArray();
      cofinsPisOut.ItemsElementName = ItemsElementName.ToArray();

      return cofinsPisOut;
    }
    /// <summary>
    /// Builds the COFINS substitution group from the Prod_CofinsST_ fields, with no CST, mirroring
    /// the PIS substitution builder.
    /// </summary>
    private object CriarTag_COFINSST(NFeItem nfeItem)
    {
      TNFeInfNFeDetImpostoCOFINSST cofinsPisSt = new TNFeInfNFeDetImpostoCOFINSST();
      IList<string> Items = new List<string>();

      IList<ItemsChoiceType4> ItemsElementName = new List<ItemsChoiceType4>();
      Items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsST_ValorBC, _decimal2casas, '.'));
      ItemsElementName.Add(ItemsChoiceType4.vBC);
      Items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsST_PercAliquota, _decimal2casas, '.'));
      ItemsElementName.Add(ItemsChoiceType4.pCOFINS);

      cofinsPisSt.vCOFINS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_CofinsST_Valor, _decimal2casas, '.');
      cofinsPisSt.Items = Items.ToArray();
      cofinsPisSt.ItemsElementName = ItemsElementName.ToArray();

      return cofinsPisSt;
    }

    /// <summary>
    /// Builds the invoice-level totals from amounts already held on the NFe entity; nothing is
    /// summed from the items here. ICMSTot is always present, while the ISSQN and retention blocks
    /// are attached only when their trigger amounts are positive, so a zero or negative trigger
    /// leaves that block out of the object entirely.
    /// </summary>
    private TNFeInfNFeTotal CriarTag_TNFeInfNFeTotal(NFe entNfe)
    {
      TNFeInfNFeTotal InfNFeTotal = new TNFeInfNFeTotal();

      //ICMSTot - Bloco de valores totais da NFe
      TNFeInfNFeTotalICMSTot InfNFeTotalICMSTot = new TNFeInfNFeTotalICMSTot();
      // ICMSTot is linked to the parent before its fields are filled; both refer to the same
      // object, so the assignments below still reach the result.
      InfNFeTotal.ICMSTot = InfNFeTotalICMSTot;
      //vBC - BC ICMS

      InfNFeTotalICMSTot.vBC = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalBaseCalculo, _decimal2casas, '.');

      //vICMS - Valor ICMS
      InfNFeTotalICMSTot.vICMS = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotal, _decimal2casas, '.');

      //vBCST - Valor BC ICMS ST
      InfNFeTotalICMSTot.vBCST = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorBCST, _decimal2casas, '.');

      //vST - Valor ICMS Substituição
      InfNFeTotalICMSTot.vST = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalST, _decimal2casas, '.');

      //vICMSDeson - Valor ICMS Desonerado
      InfNFeTotalICMSTot.vICMSDeson = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalDesonerado, _decimal2casas, '.');

      //vProd - Valor Total Produtos e Serviços
      InfNFeTotalICMSTot.vProd = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalProdServicos, _decimal2casas, '.');

      //vFrete - Valor Frete
      InfNFeTotalICMSTot.vFrete = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalFrete, _decimal2casas, '.');

      //vSeguro - Valor Seguro
      InfNFeTotalICMSTot.vSeg = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalSeguro, _decimal2casas, '.');

      //vDesc - Valor Desconto
      InfNFeTotalICMSTot.vDesc = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalDesconto, _decimal2casas, '.');

      //vII - Valor II
      InfNFeTotalICMSTot.vII = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalImpostoImportacao, _decimal2casas, '.');

      //vIPI - Valor IPI
      InfNFeTotalICMSTot.vIPI = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalIPI, _decimal2casas, '.');

      //vPIS - Valor Pis
      InfNFeTotalICMSTot.vPIS = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalPIS, _decimal2casas, '.');

      //vCOFINS - Valor Cofins
      InfNFeTotalICMSTot.vCOFINS = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalCOFINS, _decimal2casas, '.');

      //vOutro - Outras despesas acessórias
      InfNFeTotalICMSTot.vOutro = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorTotalOutro, _decimal2casas, '.');

      //vNF - Valor Total da NFe
      InfNFeTotalICMSTot.vNF = ValidarCampo.ValidarCampoDecimal(entNfe.Icms_ValorNF, _decimal2casas, '.');

      //Valor do FCP da UF de destino, Valor do ICMS Intraestadual da UF de destino e Valor do ICMS Interestadual da UF do Remetente
      if (entNfe.IcmsUFDestino_ValorTotalFCP > 0)
        InfNFeTotalICMSTot.vFCPUFDest = ValidarCampo.ValidarCampoDecimal(entNfe.IcmsUFDestino_ValorTotalFCP, _decimal2casas, '.');

      // The three interstate destination fields are set only when positive; left unset, the
      // schema's string fields stay null, and the serializer writes no element for a null string.
      if (entNfe.IcmsUfDestino_ValorTotal_UFDestino > 0)
        InfNFeTotalICMSTot.vICMSUFDest = ValidarCampo.ValidarCampoDecimal(entNfe.IcmsUfDestino_ValorTotal_UFDestino, _decimal2casas, '.');

      if (entNfe.IcmsUfDestino_ValorTotal_UFRemetente > 0)
        InfNFeTotalICMSTot.vICMSUFRemet = ValidarCampo.ValidarCampoDecimal(entNfe.IcmsUfDestino_ValorTotal_UFRemetente, _decimal2casas, '.');

      //Fim das Tag de destino 

      //ISSQNTot - Bloco de valores totais do ISSQN
      if (entNfe.Issqn_ValorTotalServico > 0)
      {
        // The ISSQN block is created only when the total service value is positive; that value is
        // then always written as vServ, while most other fields inside depend on their own
        // positive check.
        TNFeInfNFeTotalISSQNtot InfNfeTotalISSQN = new TNFeInfNFeTotalISSQNtot();
        InfNFeTotal.ISSQNtot = InfNfeTotalISSQN;
        //vBC - Valor da Base de Cálculo do ISS
        if (entNfe.Issqn_ValorTotalBaseCalculo > 0)
          InfNfeTotalISSQN.vBC = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorTotalBaseCalculo, _decimal2casas, '.');

        //vServ - Valor Total dos Serviços sob não-incidência ou não tributados pelo ICMS
        InfNfeTotalISSQN.vServ = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorTotalServico, _decimal2casas, '.');

        //vISS - Valor Total do ISS
        if (entNfe.Issqn_ValorTotal > 0)
          InfNfeTotalISSQN.vISS = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorTotal, _decimal2casas, '.');
        //vPIS - Valor do PIS sobre serviços
        if (entNfe.Issqn_ValorTotalPIS > 0)
        {
          // vPIS and vCOFINS are set together, both only when the PIS total on services is
          // positive.
          InfNfeTotalISSQN.vPIS = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorTotalPIS, _decimal2casas, '.');
          //vCOFINS - Valor da COFINS sobre Serviços
          InfNfeTotalISSQN.vCOFINS = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorTotalCOFINS, _decimal2casas, '.');
        }

        //dCompet - Data da Prestação do Serviço
        InfNfeTotalISSQN.dCompet = entNfe.Issqn_DataServico.ToString("yyyy-MM-dd");
        //vDeducao - Valor dedução para redução da Base de Cálculo
        if (entNfe.Issqn_ValorDeducao > 0)
          InfNfeTotalISSQN.vDeducao = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorDeducao, _decimal2casas, '.');
        //vOutro - Valor Outras Retenções              
        if (entNfe.Issqn_Outro > 0)
          InfNfeTotalISSQN.vOutro = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_Outro, _decimal2casas, '.');
        //vDescIncond - Valor Desconto Incondicionado
        if (entNfe.Issqn_ValorDescIncond > 0)
          InfNfeTotalISSQN.vDescIncond = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorDescIncond, _decimal2casas, '.');
        //vDescCond - Valor Desconto Condicionado   
        if (entNfe.Issqn_ValorDescCond > 0)
          InfNfeTotalISSQN.vDescCond = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorDescCond, _decimal2casas, '.');
        //vISSRet - Valor Total Retenção ISS               
        if (entNfe.Issqn_ValorTotalRetencao > 0)
          InfNfeTotalISSQN.vISSRet = ValidarCampo.ValidarCampoDecimal(entNfe.Issqn_ValorTotalRetencao, _decimal2casas, '.');
        //cRegTrib - Código do Regime Especial de Tributação
        if (entNfe.Issqn_CodRegimeEspTrib > 0)
        {
          // Unlike the CST codes, the regime code is not padded, so a value of 1 gives "Item1";
          // Enum.Parse throws if no member has that name.
          string CSTString = string.Format("Item{0}", entNfe.Issqn_CodRegimeEspTrib);
          InfNfeTotalISSQN.cRegTrib = (TNFeInfNFeTotalISSQNtotCRegTrib)System.Enum.Parse(typeof(TNFeInfNFeTotalISSQNtotCRegTrib), CSTString);
          // cRegTrib is an enum value type, so the serializer writes it only when
          // cRegTribSpecified is true; this flag is set only on this path, leaving the element out
          // when the code is zero or negative.
          InfNfeTotalISSQN.cRegTribSpecified = true;
        }
      }

      //retTrib - Bloco de valores totais de retenções da NFe
      if (entNfe.Reten_ValorTotalBaseCalculoIRRF > 0
          ||
          entNfe.Reten_ValorTotalBCRetencaoPrevidencia > 0
          ||
          entNfe.Reten_ValorTotalRetencaoPrevidencia > 0
          ||
          entNfe.Reten_ValorTotalRetidoCONFIS > 0
          ||
          entNfe.Reten_ValorTotalRetidoCSLL > 0
          ||
          entNfe.Reten_ValorTotalRetidoIRRF > 0
          ||
          entNfe.Reten_ValorTotalRetidoPIS > 0)
      {
        // Reached when any of the seven retention amounts is positive; inside, each field is
        // written only if its own amount is positive. For example, with only a retained IRRF of
        // 10.00 the block contains vIRRF alone.
        TNFeInfNFeTotalRetTrib infNfeRetTrib = new TNFeInfNFeTotalRetTrib();
        InfNFeTotal.retTrib = infNfeRetTrib;

        //vRetPIS - Valor Retido de PIS
        if (entNfe.Reten_ValorTotalRetidoPIS > 0)
          infNfeRetTrib.vRetPIS = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalRetidoPIS, _decimal2casas, '.');
        //vRetCOFINS - Valor Retido de COFINS
        if (entNfe.Reten_ValorTotalRetidoCONFIS > 0)
          infNfeRetTrib.vRetCOFINS = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalRetidoCONFIS, _decimal2casas, '.');
        //vRetCSLL - Valor Retido de CSLL
        if (entNfe.Reten_ValorTotalRetidoCSLL > 0)
          infNfeRetTrib.vRetCSLL = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalRetidoCSLL, _decimal2casas, '.');
        //vBCIRRF - Base de Cálculo do IRRF
        if (entNfe.Reten_ValorTotalBaseCalculoIRRF > 0)
          infNfeRetTrib.vBCIRRF = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalBaseCalculoIRRF, _decimal2casas, '.');
        //vIRRF - Valor Retido de IRRF
        if (entNfe.Reten_ValorTotalRetidoIRRF > 0)
          infNfeRetTrib.vIRRF = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalRetidoIRRF, _decimal2casas, '.');
        //vBCRetPrev - Base de Cálculo da Retenção da Previdência Social
        if (entNfe.Reten_ValorTotalBCRetencaoPrevidencia > 0)
          infNfeRetTrib.vBCRetPrev = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalBCRetencaoPrevidencia, _decimal2casas, '.');
        //vRetPrev - Valor da Retenção da Previdência Social
        if (entNfe.Reten_ValorTotalRetencaoPrevidencia > 0)
          infNfeRetTrib.vRetPrev = ValidarCampo.ValidarCampoDecimal(entNfe.Reten_ValorTotalRetencaoPrevidencia, _decimal2casas, '.');
      }
      // Blocks whose trigger amounts were not positive are left null on the returned object.
      return InfNFeTotal;
    }
  }
}
