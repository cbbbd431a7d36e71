/*
 * Builds the ICMS tax group for one invoice item, using the 4.00 layout schema classes. The item's
 * tax situation code is turned into a string and matched in a single switch. Each case creates the
 * matching schema object and sets its code enum. It then turns the item's origin and base-mode
 * numbers into enum members named "Item" plus the number, and copies the item's amounts through
 * ValidarCampo.ValidarCampoDecimal with the precision field _decimal2casas or _decimal4casas. Some
 * amounts are always copied, others only when greater than zero. The object comes back typed as
 * object, or as null when no case matches.
 */
using System;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00;
using Jalritor.NF_e.UtilNFe;

namespace Jalritor.NF_e {
    public partial class EnvioNFCe {
        /// <summary>
        /// Returns one of the ICMS00 to ICMSSN900 schema objects as a plain object, so the caller
        /// must put it into the right typed slot itself. Only the "60" and "500" cases read
        /// optanteROTST: when it is true, those cases fill the effective-value fields and not the
        /// retained-ST fields. nfeItem is not checked, so a null item throws a
        /// NullReferenceException at the first property read.
        /// </summary>
        private object CriarTag_ICMS_4_00(NFeItem nfeItem, bool optanteROTST) {
            // The code's string form is padded on the right, not the left, so a single digit
            // becomes the tens digit. For example, a value of 0 gives "00", 4 gives "40" and 6
            // gives "60". Two- and three-digit values such as "51" or "101" pass through
            // unchanged, and the switch below matches on this padded text.
            var CST = nfeItem.Prod_IcmsCst.ToString().PadRight(2, '0');
            // These working strings are declared once, before the switch, because every case
            // section shares the switch block's scope. Declaring a string named orig in two
            // sections would be a duplicate-name compile error, and the same rule is why each case
            // names its schema object differently.
            string orig = string.Empty;
            string modBC = string.Empty;
            string modBCST = string.Empty;
            // motDesICMS is only filled inside the desoneração blocks, which run only when
            // Prod_IcmsValorDes is above zero. Otherwise it stays empty and is never read.
            string motDesICMS = string.Empty;


            // Codes "00" to "90" go to the regular-regime groups, and the three-digit codes "101"
            // to "900" go to the ICMSSN groups. Every case returns directly, so none falls through
            // to the next. A code with no case reaches the final return null.
            switch (CST) {
                case "00":
                    #region 4.00
                    TNFeInfNFeDetImpostoICMSICMS00 ICMS00 = new TNFeInfNFeDetImpostoICMSICMS00();

                    // The numeric origin becomes an enum member name: Prod_IcmsOrig 2 yields
                    // "Item2". Enum.Parse throws an ArgumentException when no member has that
                    // name, so an origin outside the enum stops the whole build rather than
                    // producing an object with a default origin.
                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMS00.orig = (Torig)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.Torig), orig);
                    // The CST member is fixed for each case because the switch has already
                    // selected it; the item's raw code is not parsed again.
                    ICMS00.CST = TNFeInfNFeDetImpostoICMSICMS00CST.Item00;

                    modBC = $"Item{nfeItem.Prod_IcmsModBaseCalculo}";
                    // modBC uses the same "Item" plus number scheme, but each group has its own
                    // base-mode enum type. The parse therefore has to name the group-specific
                    // type, and a value missing from that type throws.
                    ICMS00.modBC = (TNFeInfNFeDetImpostoICMSICMS00ModBC)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS00ModBC), modBC);

                    // Base, rate and ICMS amount are always set in this group, even when they are
                    // zero. Each one goes through ValidarCampoDecimal with the two-decimal
                    // precision field.
                    ICMS00.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas);
                    ICMS00.pICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas);
                    ICMS00.vICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas);

                    // The FCP rate and value are optional here: a zero or negative amount leaves
                    // the property unset on the new object. Each of the two is checked on its own.
                    if (nfeItem.Prod_IcmsPercentualFCP > 0) {
                        ICMS00.pFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCP, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsValorFCP > 0) {
                        ICMS00.vFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP, _decimal2casas);
                    }

                    return ICMS00;
                #endregion
                case "10":
                    #region 4.00
                    // Group 10 carries the item's own ICMS (base, rate, value) and, further down,
                    // the substitution (ST) amounts. Both halves are filled on the same object.
                    TNFeInfNFeDetImpostoICMSICMS10 ICMS10 = new TNFeInfNFeDetImpostoICMSICMS10();
                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMS10.orig = (Torig)Enum.Parse(typeof(Torig), orig);

                    ICMS10.CST = TNFeInfNFeDetImpostoICMSICMS10CST.Item10;
                    ICMS10.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas);
                    ICMS10.vICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas);

                    modBC = $"Item{nfeItem.Prod_IcmsModBaseCalculo}";
                    ICMS10.modBC = (TNFeInfNFeDetImpostoICMSICMS10ModBC)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS10ModBC), modBC);

                    ICMS10.pICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas);

                    // Each of the three FCP fields is tested on its own. An item with vFCP above
                    // zero but a zero base therefore gets only vFCP, and nothing here cross-checks
                    // the three against each other.
                    if (nfeItem.Prod_IcmsValorBaseFCP > 0) {
                        ICMS10.vBCFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCP, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCP > 0) {
                        ICMS10.pFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCP, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCP > 0) {
                        ICMS10.vFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP, _decimal2casas);

                    }


                    // The ST base mode is parsed from Prod_IcmsModBCST into this group's own
                    // ModBCST enum. Like modBC, it throws when the number has no matching "Item"
                    // member.
                    modBCST = $"Item{nfeItem.Prod_IcmsModBCST}";
                    ICMS10.modBCST = (TNFeInfNFeDetImpostoICMSICMS10ModBCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS10ModBCST), modBCST);

                    // The ST value-added margin is written only when it is positive, so a zero
                    // margin leaves pMVAST unset.
                    if (nfeItem.Prod_IcmsPercMargValAdST > 0) {
                        ICMS10.pMVAST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas);
                    }

                    // The ST base, rate and value are always copied for group 10, whatever their
                    // value, each with two-decimal precision.
                    ICMS10.vBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas);
                    ICMS10.pICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas);
                    ICMS10.vICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas);

                    // The ST base reduction percentage is optional and is set only for values
                    // above zero.
                    if (nfeItem.Prod_IcmsPercRedBCST > 0) {
                        ICMS10.pRedBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas);
                    }

                    // FCP on the ST portion follows the same rule as the own-ICMS FCP: each of
                    // base, rate and value is written only when it is above zero.
                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0) {
                        ICMS10.vBCFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCPST > 0) {
                        ICMS10.pFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCPST > 0) {
                        ICMS10.vFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas);
                    }

                    return ICMS10;
                #endregion
                case "20":
                    #region 4.00

                    // Group 20 is the reduced-base case. Here pRedBC is always assigned, even at
                    // zero, while groups 51, 90 and SN900 assign it only when it is positive.
                    TNFeInfNFeDetImpostoICMSICMS20 ICMS20 = new TNFeInfNFeDetImpostoICMSICMS20();

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMS20.orig = (Torig)Enum.Parse(typeof(Torig), orig);

                    ICMS20.CST = TNFeInfNFeDetImpostoICMSICMS20CST.Item20;
                    ICMS20.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas);
                    ICMS20.vICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas);
                    ICMS20.pICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas);
                    ICMS20.pRedBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoBC, _decimal2casas);

                    modBC = $"Item{nfeItem.Prod_IcmsModBaseCalculo}";
                    ICMS20.modBC = (TNFeInfNFeDetImpostoICMSICMS20ModBC)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS20ModBC), modBC);

                    // Desoneração is triggered only by a positive Prod_IcmsValorDes. When that
                    // value is zero, the motive is never read, so an invalid motive on such an
                    // item goes through unnoticed.
                    if (nfeItem.Prod_IcmsValorDes > 0) {
                        ICMS20.vICMSDeson = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas);
                        motDesICMS = $"Item{nfeItem.Prod_IcmsMotDes}";
                        // Enum.IsDefined is checked before Enum.Parse so that an unknown motive
                        // fails with a message naming the product code (Prod_Codigo) instead of
                        // Enum.Parse's generic ArgumentException. For example, Prod_IcmsMotDes 9
                        // is looked up as "Item9" in this group's MotDesICMS enum.
                        if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoICMSICMS20MotDesICMS), motDesICMS))
                            throw new Exception($"Produto {nfeItem.Prod_Codigo} com motivo do ICMS desonerado inválido!");
                        ICMS20.motDesICMS = (TNFeInfNFeDetImpostoICMSICMS20MotDesICMS)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS20MotDesICMS), motDesICMS);
                    }

                    // The FCP base, rate and value for group 20 are each optional and are set only
                    // when positive.
                    if (nfeItem.Prod_IcmsValorBaseFCP > 0) {
                        ICMS20.vBCFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCP, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCP > 0) {
                        ICMS20.pFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCP, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCP > 0) {
                        ICMS20.vFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP, _decimal2casas);

                    }

                    return ICMS20;
                #endregion
                case "30":
                    #region 4.00

                    // Group 30 has no own-ICMS base, rate or value; it is built only from the ST
                    // amounts, the optional ST reductions, FCP-ST and desoneração.
                    TNFeInfNFeDetImpostoICMSICMS30 ICMS30 = new TNFeInfNFeDetImpostoICMSICMS30();
                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMS30.orig = (Torig)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.Torig), orig);

                    ICMS30.CST = TNFeInfNFeDetImpostoICMSICMS30CST.Item30;

                    // vBCST and vICMSST are always set here, and pICMSST follows right after the
                    // base mode is parsed.
                    ICMS30.vBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas);
                    ICMS30.vICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas);

                    modBCST = $"Item{nfeItem.Prod_IcmsModBCST}";
                    ICMS30.modBCST = (TNFeInfNFeDetImpostoICMSICMS30ModBCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS30ModBCST), modBCST);

                    ICMS30.pICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas);

                    if (nfeItem.Prod_IcmsPercMargValAdST > 0) {
                        ICMS30.pMVAST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsPercRedBCST > 0) {
                        ICMS30.pRedBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas);
                    }

                    // Desoneração for group 30 uses the ICMS30 motive enum. An unknown motive
                    // throws the same product-specific exception used by the other groups.
                    if (nfeItem.Prod_IcmsValorDes > 0) {
                        ICMS30.vICMSDeson = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas);
                        motDesICMS = $"Item{nfeItem.Prod_IcmsMotDes}";
                        if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoICMSICMS30MotDesICMS), motDesICMS))
                            throw new Exception($"Produto {nfeItem.Prod_Codigo} com motivo do ICMS desonerado inválido!");
                        ICMS30.motDesICMS = (TNFeInfNFeDetImpostoICMSICMS30MotDesICMS)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS30MotDesICMS), motDesICMS);
                    }

                    // The FCP-ST base, rate and value are optional for group 30 and are each
                    // checked against zero separately.
                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0) {
                        ICMS30.vBCFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCPST > 0) {
                        ICMS30.pFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal4casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCPST > 0) {
                        ICMS30.vFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas);
                    }

                    return ICMS30;

                #endregion
                case "40":
                    #region 4.00
                    // Group 40 carries only origin, CST and optional desoneração; no amounts are
                    // copied unless Prod_IcmsValorDes is positive.
                    TNFeInfNFeDetImpostoICMSICMS40 ICMS40 = new TNFeInfNFeDetImpostoICMSICMS40();

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMS40.orig = (Torig)Enum.Parse(typeof(Torig), orig);

                    ICMS40.CST = TNFeInfNFeDetImpostoICMSICMS40CST.Item40;

                    // The motive is validated against the ICMS40 motive enum, and codes 41 and 50
                    // reuse that same enum below.
                    if (nfeItem.Prod_IcmsValorDes > 0) {
                        ICMS40.vICMSDeson = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas);
                        motDesICMS = $"Item{nfeItem.Prod_IcmsMotDes}";
                        if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoICMSICMS40MotDesICMS), motDesICMS))
                            throw new Exception($"Produto {nfeItem.Prod_Codigo} com motivo do ICMS desonerado inválido!");
                        ICMS40.motDesICMS = (TNFeInfNFeDetImpostoICMSICMS40MotDesICMS)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS40MotDesICMS), motDesICMS);
                    }
                    return ICMS40;
                #endregion
                case "41":
                    #region 4.00
                    // Code "41" reuses the ICMS40 schema class; only the CST member (Item41) sets
                    // it apart from a "40" item. Its origin and desoneração handling are the same.
                    TNFeInfNFeDetImpostoICMSICMS40 ICMS41 = new TNFeInfNFeDetImpostoICMSICMS40();
                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMS41.orig = (Torig)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.Torig), orig);

                    ICMS41.CST = TNFeInfNFeDetImpostoICMSICMS40CST.Item41;

                    if (nfeItem.Prod_IcmsValorDes > 0) {
                        ICMS41.vICMSDeson = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas);
                        motDesICMS = $"Item{nfeItem.Prod_IcmsMotDes}";
                        if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoICMSICMS40MotDesICMS), motDesICMS))
                            throw new Exception($"Produto {nfeItem.Prod_Codigo} com motivo do ICMS desonerado inválido!");
                        ICMS41.motDesICMS = (TNFeInfNFeDetImpostoICMSICMS40MotDesICMS)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS40MotDesICMS), motDesICMS);
                    }
                    return ICMS41;
                #endregion
                case "50":
                    #region 4.00
                    // Code "50" is also built as an ICMS40 object, with CST Item50 and the same
                    // optional desoneração block.
                    TNFeInfNFeDetImpostoICMSICMS40 ICMS50 = new TNFeInfNFeDetImpostoICMSICMS40();

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMS50.orig = (Torig)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.Torig), orig);

                    ICMS50.CST = TNFeInfNFeDetImpostoICMSICMS40CST.Item50;

                    if (nfeItem.Prod_IcmsValorDes > 0) {
                        ICMS50.vICMSDeson = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas);
                        motDesICMS = $"Item{nfeItem.Prod_IcmsMotDes}";
                        if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoICMSICMS40MotDesICMS), motDesICMS))
                            throw new Exception($"Produto {nfeItem.Prod_Codigo} com motivo do ICMS desonerado inválido!");
                        ICMS50.motDesICMS = (TNFeInfNFeDetImpostoICMSICMS40MotDesICMS)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS40MotDesICMS), motDesICMS);
                    }

                    return ICMS50;
                #endregion
                case "51":
                    #region 4.00
                    // Group 51 makes every amount optional: each field below is written only when
                    // positive. An item whose amounts are all zero produces an object with just
                    // origin, CST and modBC.
                    TNFeInfNFeDetImpostoICMSICMS51 ICMS51 = new TNFeInfNFeDetImpostoICMSICMS51();

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMS51.orig = (Torig)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.Torig), orig);

                    ICMS51.CST = TNFeInfNFeDetImpostoICMSICMS51CST.Item51;

                    // modBC is always parsed for group 51, even though every numeric field after
                    // it is conditional, so an invalid base mode still throws here.
                    modBC = $"Item{nfeItem.Prod_IcmsModBaseCalculo}";
                    ICMS51.modBC = (TNFeInfNFeDetImpostoICMSICMS51ModBC)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS51ModBC), modBC);

                    if (nfeItem.Prod_IcmsPercReducaoBC > 0) {
                        ICMS51.pRedBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoBC, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsValorBC > 0) {
                        ICMS51.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsAliquota > 0) {
                        ICMS51.pICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas);
                    }

                    // The operation ICMS value, the deferral percentage and the deferred ICMS
                    // amount are three separate fields, and each is set independently.
                    if (nfeItem.Prod_IcmsValorOperacao > 0) {
                        ICMS51.vICMSOp = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorOperacao, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsPercDif > 0) {
                        // The deferral percentage is passed the four-decimal precision field,
                        // while the amounts in this group use two decimals.
                        ICMS51.pDif = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercDif, _decimal4casas);
                    }

                    if (nfeItem.Prod_IcmsDif > 0) {
                        ICMS51.vICMSDif = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsDif, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsValor > 0) {
                        ICMS51.vICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsValorBaseFCP > 0) {
                        ICMS51.vBCFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCP, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCP > 0) {
                        // In group 51 the FCP rate is passed the four-decimal precision field,
                        // unlike the FCP base and value around it.
                        ICMS51.pFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCP, _decimal4casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCP > 0) {
                        ICMS51.vFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP, _decimal2casas);
                    }

                    return ICMS51;
                #endregion
                case "60":
                    #region 4.00
                    // Group 60 covers ST already charged earlier. It fills either the
                    // effective-value fields or the retained-ST fields, never both.
                    TNFeInfNFeDetImpostoICMSICMS60 ICMS60 = new TNFeInfNFeDetImpostoICMSICMS60();

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMS60.orig = (Torig)Enum.Parse(typeof(Torig), orig);

                    ICMS60.CST = TNFeInfNFeDetImpostoICMSICMS60CST.Item60;

                    // The single bar evaluates both operands, but neither has side effects, so it
                    // behaves like a logical OR. Example: with an effective rate of 0 and
                    // optanteROTST false, the else branch runs. With optanteROTST true, the
                    // effective branch runs even when all four effective amounts are zero, and
                    // writes them as zero.
                    if (nfeItem.Prod_IcmsPercAliquotaEfetivo > 0 | optanteROTST) {
                        // The effective base reduction and effective rate are passed four
                        // decimals, and the effective base and ICMS amounts two decimals.
                        ICMS60.pRedBCEfet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoValorBaseEfetivo, _decimal4casas);
                        ICMS60.pICMSEfet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaEfetivo, _decimal4casas);
                        ICMS60.vBCEfet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseEfetivo, _decimal2casas);
                        ICMS60.vICMSEfet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorEfetivo, _decimal2casas);
                    }
                    //Trecho para retenção de ST
                    else {
                        // On the retained-ST path, the base, rate and value of retained ST are
                        // always written. Only the three FCP retained fields below are optional.
                        ICMS60.vBCSTRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCRetST, _decimal2casas);
                        // In group 60, pST is passed the four-decimal precision field.
                        ICMS60.pST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal4casas);
                        ICMS60.vICMSSTRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorRetST, _decimal2casas);

                        // Each retained FCP field is set only when positive, so an item with no
                        // FCP retention leaves all three unset.
                        if (nfeItem.Prod_IcmsValorBaseFCPRetST > 0) {
                            ICMS60.vBCFCPSTRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPRetST, _decimal2casas);
                        }
                        if (nfeItem.Prod_IcmsPercentualFCPRetST > 0) {
                            ICMS60.pFCPSTRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPRetST, _decimal4casas);
                        }
                        if (nfeItem.Prod_IcmsValorFCPRetST > 0) {
                            ICMS60.vFCPSTRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPRetST, _decimal2casas);
                        }

                    }

                    return ICMS60;
                #endregion
                case "70":
                    #region 4.00
                    // Group 70 combines a reduced own-ICMS base with ST. It fills pRedBC, vBC,
                    // pICMS and vICMS unconditionally, before the ST part.
                    TNFeInfNFeDetImpostoICMSICMS70 ICMS70 = new TNFeInfNFeDetImpostoICMSICMS70();

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMS70.orig = (Torig)Enum.Parse(typeof(Torig), orig);

                    ICMS70.CST = TNFeInfNFeDetImpostoICMSICMS70CST.Item70;

                    modBC = $"Item{nfeItem.Prod_IcmsModBaseCalculo}";
                    ICMS70.modBC = (TNFeInfNFeDetImpostoICMSICMS70ModBC)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS70ModBC), modBC);

                    ICMS70.pRedBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoBC, _decimal2casas);

                    ICMS70.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas);

                    ICMS70.pICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas);

                    ICMS70.vICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas);

                    if (nfeItem.Prod_IcmsValorBaseFCP > 0) {
                        ICMS70.vBCFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCP, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCP > 0) {
                        ICMS70.pFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCP, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCP > 0) {
                        ICMS70.vFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP, _decimal2casas);

                    }

                    // The ST half of group 70 follows the same pattern as group 10: the mode is
                    // parsed, margin and reduction are optional, and base, rate and value are
                    // always set.
                    modBCST = $"Item{nfeItem.Prod_IcmsModBCST}";
                    ICMS70.modBCST = (TNFeInfNFeDetImpostoICMSICMS70ModBCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS70ModBCST), modBCST);

                    if (nfeItem.Prod_IcmsPercMargValAdST > 0) {
                        ICMS70.pMVAST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsPercRedBCST > 0) {
                        ICMS70.pRedBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas);
                    }

                    ICMS70.vBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas);

                    ICMS70.pICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas);

                    ICMS70.vICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas);

                    // FCP-ST fields for group 70 are each written only when above zero.
                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0) {
                        ICMS70.vBCFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCPST > 0) {
                        ICMS70.pFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCPST > 0) {
                        ICMS70.vFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas);
                    }

                    // Group 70 handles desoneração last, after all ST fields, validating the
                    // motive against the ICMS70 motive enum before parsing it.
                    if (nfeItem.Prod_IcmsValorDes > 0) {
                        ICMS70.vICMSDeson = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas);
                        motDesICMS = $"Item{nfeItem.Prod_IcmsMotDes}";
                        if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoICMSICMS70MotDesICMS), motDesICMS))
                            throw new Exception($"Produto {nfeItem.Prod_Codigo} com motivo do ICMS desonerado inválido!");
                        ICMS70.motDesICMS = (TNFeInfNFeDetImpostoICMSICMS70MotDesICMS)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS70MotDesICMS), motDesICMS);
                    }
                    return ICMS70;
                #endregion
                case "90":
                    #region 4.00
                    // Group 90 can carry own ICMS, FCP, ST, FCP-ST and desoneração together; each
                    // optional part is gated by its own positive-value check.
                    TNFeInfNFeDetImpostoICMSICMS90 ICMS90 = new TNFeInfNFeDetImpostoICMSICMS90();

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMS90.orig = (Torig)Enum.Parse(typeof(Torig), orig);

                    ICMS90.CST = TNFeInfNFeDetImpostoICMSICMS90CST.Item90;

                    modBC = $"Item{nfeItem.Prod_IcmsModBaseCalculo}";
                    ICMS90.modBC = (TNFeInfNFeDetImpostoICMSICMS90ModBC)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS90ModBC), modBC);

                    // vBC is always written for group 90, while pRedBC just after it is optional.
                    ICMS90.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas);

                    if (nfeItem.Prod_IcmsPercReducaoBC > 0) {
                        ICMS90.pRedBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoBC, _decimal2casas);
                    }

                    // The own-ICMS rate and value are copied unconditionally, even when they are
                    // zero.
                    ICMS90.pICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas);

                    ICMS90.vICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas);

                    if (nfeItem.Prod_IcmsValorBaseFCP > 0) {
                        ICMS90.vBCFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCP, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCP > 0) {
                        ICMS90.pFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCP, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCP > 0) {
                        ICMS90.vFCP = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP, _decimal2casas);

                    }

                    // The ST mode is parsed for every group 90 item, so Prod_IcmsModBCST must name
                    // a member of the ICMS90 ModBCST enum even when the item has no ST amounts.
                    modBCST = $"Item{nfeItem.Prod_IcmsModBCST}";
                    ICMS90.modBCST = (TNFeInfNFeDetImpostoICMSICMS90ModBCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS90ModBCST), modBCST);

                    if (nfeItem.Prod_IcmsPercMargValAdST > 0) {
                        ICMS90.pMVAST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsPercRedBCST > 0) {
                        ICMS90.pRedBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas);
                    }

                    ICMS90.vBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas);

                    ICMS90.pICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas);

                    ICMS90.vICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas);

                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0) {
                        ICMS90.vBCFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCPST > 0) {
                        ICMS90.pFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCPST > 0) {
                        ICMS90.vFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas);
                    }

                    // The desoneração block for group 90 uses its own motive enum and the same
                    // product-specific exception message as the other groups.
                    if (nfeItem.Prod_IcmsValorDes > 0) {
                        ICMS90.vICMSDeson = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas);
                        motDesICMS = $"Item{nfeItem.Prod_IcmsMotDes}";
                        if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoICMSICMS90MotDesICMS), motDesICMS))
                            throw new Exception($"Produto {nfeItem.Prod_Codigo} com motivo do ICMS desonerado inválido!");
                        ICMS90.motDesICMS = (TNFeInfNFeDetImpostoICMSICMS90MotDesICMS)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMS90MotDesICMS), motDesICMS);
                    }
                    return ICMS90;
                #endregion
                case "101":
                    #region 4.00

                    // CSOSN 101 is the first simplified-regime (ICMSSN) group. The CSOSN member is
                    // set before orig, but these are plain property writes, so their order has no
                    // effect on the result.
                    TNFeInfNFeDetImpostoICMSICMSSN101 ICMSSN101 = new TNFeInfNFeDetImpostoICMSICMSSN101();
                    ICMSSN101.CSOSN = TNFeInfNFeDetImpostoICMSICMSSN101CSOSN.Item101;

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMSSN101.orig = (Torig)Enum.Parse(typeof(Torig), orig);
                    // The credit rate and credit amount are always copied for 101, each with
                    // two-decimal precision, even when they are zero.
                    ICMSSN101.pCredSN = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliqCredSN, _decimal2casas);
                    ICMSSN101.vCredICMSSN = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorCredSN, _decimal2casas);
                    return ICMSSN101;
                #endregion
                case "102":
                    #region 4.00
                    // CSOSN 102 carries only origin and CSOSN; no amounts are read from the item.
                    TNFeInfNFeDetImpostoICMSICMSSN102 ICMSSN102 = new TNFeInfNFeDetImpostoICMSICMSSN102();
                    ICMSSN102.CSOSN = TNFeInfNFeDetImpostoICMSICMSSN102CSOSN.Item102;

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMSSN102.orig = (Torig)Enum.Parse(typeof(Torig), orig);
                    return ICMSSN102;
                #endregion
                case "103":
                    #region 4.00
                    // Code "103" is built on the SN102 class with CSOSN Item103. Apart from that
                    // member it matches a "102" item.
                    TNFeInfNFeDetImpostoICMSICMSSN102 ICMSSN103 = new TNFeInfNFeDetImpostoICMSICMSSN102();
                    ICMSSN103.CSOSN = TNFeInfNFeDetImpostoICMSICMSSN102CSOSN.Item103;

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMSSN103.orig = (Torig)Enum.Parse(typeof(Torig), orig);
                    return ICMSSN103;
                #endregion
                case "201":
                    #region 4.00
                    // CSOSN 201 carries the ST amounts plus the simplified-regime credit. It is
                    // the ST group that also reads Prod_IcmsAliqCredSN and Prod_IcmsValorCredSN.
                    TNFeInfNFeDetImpostoICMSICMSSN201 ICMSSN201 = new TNFeInfNFeDetImpostoICMSICMSSN201();
                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMSSN201.orig = (Torig)Enum.Parse(typeof(Torig), orig);
                    ICMSSN201.CSOSN = TNFeInfNFeDetImpostoICMSICMSSN201CSOSN.Item201;

                    // The ST mode is parsed into the SN201 ModBCST enum and throws when the number
                    // has no matching member.
                    modBCST = $"Item{nfeItem.Prod_IcmsModBCST}";
                    ICMSSN201.modBCST = (TNFeInfNFeDetImpostoICMSICMSSN201ModBCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMSSN201ModBCST), modBCST);

                    if (nfeItem.Prod_IcmsPercMargValAdST > 0) {
                        ICMSSN201.pMVAST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsPercRedBCST > 0) {
                        ICMSSN201.pRedBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas);
                    }

                    // The ST base, rate and value are always set for 201; margin, reduction and
                    // the FCP-ST fields around them are optional.
                    ICMSSN201.vBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas);

                    ICMSSN201.pICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas);

                    ICMSSN201.vICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas);

                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0) {
                        ICMSSN201.vBCFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCPST > 0) {
                        ICMSSN201.pFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCPST > 0) {
                        ICMSSN201.vFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas);
                    }

                    // The credit fields are written unconditionally at the end of the 201 group.
                    ICMSSN201.pCredSN = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliqCredSN, _decimal2casas);
                    ICMSSN201.vCredICMSSN = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorCredSN, _decimal2casas);
                    return ICMSSN201;
                #endregion
                case "202":
                    #region 4.00
                    // CSOSN 202 carries ST amounts without the credit fields; otherwise it follows
                    // the same steps as 201.
                    TNFeInfNFeDetImpostoICMSICMSSN202 ICMSSN202 = new TNFeInfNFeDetImpostoICMSICMSSN202();

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMSSN202.orig = (Torig)Enum.Parse(typeof(Torig), orig);

                    ICMSSN202.CSOSN = TNFeInfNFeDetImpostoICMSICMSSN202CSOSN.Item202;

                    modBCST = $"Item{nfeItem.Prod_IcmsModBCST}";
                    ICMSSN202.modBCST = (TNFeInfNFeDetImpostoICMSICMSSN202ModBCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMSSN202ModBCST), modBCST);

                    if (nfeItem.Prod_IcmsPercMargValAdST > 0) {
                        ICMSSN202.pMVAST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsPercRedBCST > 0) {
                        ICMSSN202.pRedBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas);
                    }

                    // The ST base, rate and value for 202 are always copied, each with two-decimal
                    // precision.
                    ICMSSN202.vBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas);

                    ICMSSN202.pICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas);

                    ICMSSN202.vICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas);

                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0) {
                        ICMSSN202.vBCFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCPST > 0) {
                        ICMSSN202.pFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCPST > 0) {
                        ICMSSN202.vFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas);

                    }
                    return ICMSSN202;
                #endregion
                case "203":
                    #region 4.00
                    // Code "203" is built on the SN202 class, with CSOSN Item203 and its mode
                    // parsed into the SN202 ModBCST enum.
                    TNFeInfNFeDetImpostoICMSICMSSN202 ICMSSN203 = new TNFeInfNFeDetImpostoICMSICMSSN202();

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMSSN203.orig = (Torig)Enum.Parse(typeof(Torig), orig);

                    ICMSSN203.CSOSN = TNFeInfNFeDetImpostoICMSICMSSN202CSOSN.Item203;

                    modBCST = $"Item{nfeItem.Prod_IcmsModBCST}";
                    ICMSSN203.modBCST = (TNFeInfNFeDetImpostoICMSICMSSN202ModBCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMSSN202ModBCST), modBCST);

                    if (nfeItem.Prod_IcmsPercMargValAdST > 0) {
                        ICMSSN203.pMVAST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsPercRedBCST > 0) {
                        ICMSSN203.pRedBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas);
                    }

                    // The mandatory ST amounts for 203 are copied exactly as for 202.
                    ICMSSN203.vBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas);

                    ICMSSN203.pICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas);

                    ICMSSN203.vICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas);

                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0) {
                        ICMSSN203.vBCFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCPST > 0) {
                        ICMSSN203.pFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCPST > 0) {
                        ICMSSN203.vFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas);
                    }

                    return ICMSSN203;
                #endregion
                case "300":
                    #region 4.00
                    // Code "300" reuses the SN102 class and sets only origin and CSOSN Item300.
                    TNFeInfNFeDetImpostoICMSICMSSN102 ICMSSN300 = new TNFeInfNFeDetImpostoICMSICMSSN102();
                    ICMSSN300.CSOSN = TNFeInfNFeDetImpostoICMSICMSSN102CSOSN.Item300;

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMSSN300.orig = (Torig)Enum.Parse(typeof(Torig), orig);
                    return ICMSSN300;
                #endregion
                case "400":
                    #region 4.00
                    // Code "400" also reuses the SN102 class, again with just origin and CSOSN
                    // Item400.
                    TNFeInfNFeDetImpostoICMSICMSSN102 ICMSSN400 = new TNFeInfNFeDetImpostoICMSICMSSN102();
                    ICMSSN400.CSOSN = TNFeInfNFeDetImpostoICMSICMSSN102CSOSN.Item400;

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMSSN400.orig = (Torig)Enum.Parse(typeof(Torig), orig);
                    return ICMSSN400;
                #endregion
                case "500":
                    #region 4.00
                    // CSOSN 500 mirrors group 60: either effective values or retained-ST values
                    // are written, chosen by the same condition.
                    TNFeInfNFeDetImpostoICMSICMSSN500 ICMSSN500 = new TNFeInfNFeDetImpostoICMSICMSSN500();

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMSSN500.orig = (Torig)Enum.Parse(typeof(Torig), orig);

                    ICMSSN500.CSOSN = TNFeInfNFeDetImpostoICMSICMSSN500CSOSN.Item500;

                    // As in group 60, a true optanteROTST forces the effective branch even when
                    // the effective rate is zero. A positive effective rate picks the same branch
                    // without that flag.
                    if (nfeItem.Prod_IcmsPercAliquotaEfetivo > 0 | optanteROTST) {
                        ICMSSN500.pRedBCEfet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoValorBaseEfetivo, _decimal4casas);
                        ICMSSN500.pICMSEfet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaEfetivo, _decimal4casas);
                        ICMSSN500.vBCEfet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseEfetivo, _decimal2casas);
                        ICMSSN500.vICMSEfet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorEfetivo, _decimal2casas);
                    }
                    //Trecho para retenção de ST
                    else {
                        // Retained ST base, rate and value are always set on this path. In this
                        // group pST is passed two decimals, and the FCP retained rate below is
                        // passed two as well.
                        ICMSSN500.vBCSTRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCRetST, _decimal2casas);
                        ICMSSN500.pST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas);
                        ICMSSN500.vICMSSTRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorRetST, _decimal2casas);

                        // The three FCP retained fields are each written only when above zero.
                        if (nfeItem.Prod_IcmsValorBaseFCPRetST > 0) {
                            ICMSSN500.vBCFCPSTRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPRetST, _decimal2casas);
                        }
                        if (nfeItem.Prod_IcmsPercentualFCPRetST > 0) {
                            ICMSSN500.pFCPSTRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPRetST, _decimal2casas);
                        }
                        if (nfeItem.Prod_IcmsValorFCPRetST > 0) {
                            ICMSSN500.vFCPSTRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPRetST, _decimal2casas);
                        }

                    }

                    return ICMSSN500;
                #endregion
                case "900":
                    #region 4.00
                    // CSOSN 900 is the broadest simplified-regime group. It fills own ICMS, ST,
                    // optional FCP-ST and the credit fields on one object.
                    TNFeInfNFeDetImpostoICMSICMSSN900 ICMSSN900 = new TNFeInfNFeDetImpostoICMSICMSSN900();

                    orig = $"Item{nfeItem.Prod_IcmsOrig}";
                    ICMSSN900.orig = (Torig)Enum.Parse(typeof(Torig), orig);

                    ICMSSN900.CSOSN = TNFeInfNFeDetImpostoICMSICMSSN900CSOSN.Item900;

                    // modBC and, further down, modBCST are both always parsed for 900, so both
                    // item values must map to members of the SN900 enums.
                    modBC = $"Item{nfeItem.Prod_IcmsModBaseCalculo}";
                    ICMSSN900.modBC = (TNFeInfNFeDetImpostoICMSICMSSN900ModBC)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMSSN900ModBC), modBC);

                    // vBC, pICMS and vICMS are copied unconditionally, while pRedBC between them
                    // is set only when positive.
                    ICMSSN900.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas);

                    if (nfeItem.Prod_IcmsPercReducaoBC > 0) {
                        ICMSSN900.pRedBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoBC, _decimal2casas);
                    }

                    ICMSSN900.pICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas);

                    ICMSSN900.vICMS = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas);

                    modBCST = $"Item{nfeItem.Prod_IcmsModBCST}";
                    ICMSSN900.modBCST = (TNFeInfNFeDetImpostoICMSICMSSN900ModBCST)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSICMSSN900ModBCST), modBCST);

                    if (nfeItem.Prod_IcmsPercMargValAdST > 0) {
                        ICMSSN900.pMVAST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas);
                    }

                    if (nfeItem.Prod_IcmsPercRedBCST > 0) {
                        ICMSSN900.pRedBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas);
                    }

                    // The ST rate is assigned before the ST base here. These are independent
                    // property writes, so the order does not affect the built object.
                    ICMSSN900.pICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas);

                    ICMSSN900.vBCST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas);

                    ICMSSN900.vICMSST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas);

                    // FCP-ST base, rate and value for 900 are each optional and gated separately
                    // on being above zero.
                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0) {
                        ICMSSN900.vBCFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsPercentualFCPST > 0) {
                        ICMSSN900.pFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas);
                    }
                    if (nfeItem.Prod_IcmsValorFCPST > 0) {
                        ICMSSN900.vFCPST = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas);
                    }

                    // The credit rate and amount close the 900 group and are always written.
                    ICMSSN900.pCredSN = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliqCredSN, _decimal2casas);
                    ICMSSN900.vCredICMSSN = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorCredSN, _decimal2casas);
                    return ICMSSN900;
                    #endregion
            }

            // Reached only when the padded code matches no case. For example, Prod_IcmsCst 8 pads
            // to "80", which has no section, so the method returns null and the caller gets no
            // ICMS object.
            return null;
        }
    }
}
