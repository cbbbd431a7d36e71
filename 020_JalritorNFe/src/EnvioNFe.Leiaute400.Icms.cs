/*
 * Turns one NF-e item's stored ICMS tax code into the matching layout 4.00 ICMS group object and
 * fills that object from the item's ICMS fields. The code is right-padded and then matched by a
 * switch. Each case builds "Item"-prefixed names from the item's numeric codes, checks them with
 * Enum.IsDefined and then converts them with Enum.Parse. Each case copies decimals through
 * ValidarCampo.ValidarCampoDecimal, using the instance fields _decimal2casas or _decimal4casas and
 * a '.' separator. Optional amounts are written only when positive, and the field that gates them
 * varies from case to case. The final-consumer indicator and optanteROTST are read only in CST 60
 * and CSOSN 500, and the item's pass-through flag picks one of two group types for CST 60.
 */
using System;

namespace Jalritor.NF_e {
    public partial class EnvioNFe {
        /// <summary>
        /// Builds the ICMS group for one item. The concrete type depends on the item's tax code, so
        /// the result is returned as object. The caller must place it into the item's ICMS choice
        /// element. Any code without a case below returns null rather than throwing. Invalid
        /// origin, calculation-method or exemption-reason codes throw a plain Exception whose
        /// message the user sees.
        /// </summary>
        private object CriarTag_ICMS_4_00(Jalritor.NF_e.Entidade.NFeItem nfeItem, int consumidorFinal, string estadoEmissor, bool optanteROTST) {
            // Only a one-character code is padded, and the padding goes on the right. So 0 becomes
            // "00" and 4 becomes "40", not "04". Three-digit codes such as 101 or 900 pass through
            // unchanged. A stored value of 1 therefore selects case "10".
            string cst = nfeItem.Prod_IcmsCst.ToString().PadRight(2, '0');
            // Switch sections in C# share one declaration space, so these name holders are
            // declared once here and reassigned inside whichever case runs. The same local
            // declared in two cases would not compile. Each case assigns a holder before reading
            // it, so these empty starting values are never read.
            string orig = string.Empty;
            // Holds the name built from the item's base-calculation method. Cases 00, 10, 20, 51,
            // 70, 90 and 900 fill it, and each checks it against that group's own method enum.
            string modBC = string.Empty;
            // Holds the name built from the item's ST base method. Cases 10, 30, 70, 90, 201, 202,
            // 203 and 900 fill it, and each checks it against its own group's ST-method enum.
            string modBCST = string.Empty;
            // Holds the name built from the exemption reason. It is filled only inside the
            // positive-exemption blocks of cases 20, 30, 40, 41, 50, 70 and 90, so no other code
            // reads the reason field.
            string motDesICMS = string.Empty;

            // Two-digit cases are the normal-regime CST codes. Three-digit cases are the
            // simplified-regime CSOSN codes. Each case validates, fills and returns its own group
            // object; nothing runs after the switch.
            switch (cst) {
                // Plain normal-regime group with origin, method, base, rate and amount, plus an
                // optional fund rate and value. This group sets no fund base, unlike 10, 20, 51,
                // 70 and 90.
                case "00":
                    // The group is created first and filled field by field. If a later check
                    // throws, this half-filled object is dropped with the stack frame, because the
                    // method changes nothing outside its own locals.
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS00 tribIcms00 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS00();
                    // The schema enums name their members "Item" plus the code. Building the same
                    // name lets IsDefined check the raw code before parsing. Origin 0 becomes
                    // "Item0".
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    // Checking first turns a bad code into a readable message instead of the
                    // ArgumentException that Enum.Parse would throw. IsDefined on a string
                    // compares exact member names, so a padded value such as "Item00" is rejected.
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcms00.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.Torig), orig);
                    // The CST is fixed by the case rather than taken from the item. The group type
                    // and its CST member always agree.
                    tribIcms00.CST = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS00CST.Item00;
                    // A method code of 3 gives "Item3". The check uses this group's own ModBC
                    // enum, so the same raw code is validated separately for each group rather
                    // than against one shared list.
                    modBC = string.Format("Item{0}", nfeItem.Prod_IcmsModBaseCalculo);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS00ModBC), modBC))
                        throw new Exception("Modalidade da BC do ICMS CST 00 inválido!");
                    // IsDefined has just matched the exact member name, so this Parse resolves to
                    // that same member. The cast is needed because Enum.Parse returns object.
                    tribIcms00.modBC = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS00ModBC)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS00ModBC), modBC);
                    // Base, rate and amount are written whatever their value, zero included. Each
                    // one goes through the same helper with the two-place format and a '.'
                    // separator, and every decimal in this method follows that pattern.
                    tribIcms00.vBC = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas, '.');
                    tribIcms00.pICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas, '.');
                    // Amounts are copied here, never computed. With vBC 100.00 and pICMS 18.00 the
                    // item must already hold vICMS 18.00, because whatever it stores is written
                    // and no cross-check between base, rate and amount happens here.
                    tribIcms00.vICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas, '.');
                    // The poverty-fund fields are written only when positive. With zero or a
                    // negative value they stay unset. Rate and value are tested separately here,
                    // so either can appear without the other.
                    if (nfeItem.Prod_IcmsPercentualFCP > 0M)
                        tribIcms00.pFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCP, _decimal2casas, '.');
                    if (nfeItem.Prod_IcmsValorFCP > 0M)
                        tribIcms00.vFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP, _decimal2casas, '.');
                    // Each section ends in a return. C# forbids falling from one case into the
                    // next, and returning is what leaves the switch and hands the group back as
                    // object.
                    return tribIcms00;
                // Normal ICMS plus ST. Two fund triples are possible: the normal one is gated on
                // its base and the ST one on its value.
                case "10":
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS10 tribIcms10 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS10();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcms10.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    tribIcms10.CST = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS10CST.Item10;
                    // Normal ICMS base and amount are filled even for this ST group, whatever
                    // their value.
                    tribIcms10.vBC = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas, '.');
                    // Fields are assigned in an order that differs from the group's element order;
                    // here the amounts come before modBC. With XmlSerializer the element order
                    // comes from the generated class, so the assignment order does not change the
                    // XML.
                    tribIcms10.vICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas, '.');
                    modBC = string.Format("Item{0}", nfeItem.Prod_IcmsModBaseCalculo);
                    // The normal and ST methods are checked with separate messages, so the user
                    // can tell which code was rejected. The normal check runs first, so an item
                    // with both codes invalid reports only this one.
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS10ModBC), modBC))
                        throw new Exception("Modalidade da BC do ICMS CST 10 inválido!");
                    tribIcms10.modBC = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS10ModBC)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS10ModBC), modBC);
                    // The rate uses two places, like every CST 10 decimal except the margin.
                    tribIcms10.pICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas, '.');
                    // In this group the fund base, rate and value are gated together on the base
                    // alone. A positive rate or value with a zero base is dropped.
                    if (nfeItem.Prod_IcmsValorBaseFCP > 0M) {
                        // Example: base 1000.00, rate 2.00 and value 20.00 write all three fields.
                        // Base 0 with the same rate and value writes none of them.
                        tribIcms10.vBCFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCP, _decimal2casas, '.');
                        tribIcms10.pFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCP, _decimal2casas, '.');
                        tribIcms10.vFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP, _decimal2casas, '.');
                    }
                    // The ST method is read twice: here as text for the enum check, and below as a
                    // number compared with 4. A stored 4 becomes "Item4" for validation and also
                    // turns on the margin field.
                    modBCST = string.Format("Item{0}", nfeItem.Prod_IcmsModBCST);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS10ModBCST), modBCST))
                        throw new Exception("Modalidade da BC do ICMS ST CST 10 inválido!");
                    tribIcms10.modBCST = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS10ModBCST)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS10ModBCST), modBCST);
                    // The margin percentage is filled only when the raw ST method code equals 4.
                    // Any other method leaves pMVAST unset even if the item carries a margin. In
                    // this case it is written with four decimal places.
                    if (nfeItem.Prod_IcmsModBCST == 4)
                        tribIcms10.pMVAST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal4casas, '.');
                    // ST base, rate and amount are written unconditionally, even at zero. Only the
                    // ST reduction and the two fund groups are optional in this case.
                    tribIcms10.vBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas, '.');
                    tribIcms10.pICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas, '.');
                    tribIcms10.vICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas, '.');
                    // Reduction of the ST base is optional and written only when positive.
                    if (nfeItem.Prod_IcmsPercRedBCST > 0M)
                        tribIcms10.pRedBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas, '.');
                    // The ST fund triple is gated on the fund value, not on its base. A base with
                    // a zero value is not written.
                    if (nfeItem.Prod_IcmsValorFCPST > 0M) {
                        // Example: fund value 5.00 with base 250.00 and rate 2.00 writes the whole
                        // triple. The same base and rate with value 0 write nothing. Value 5.00
                        // with base 0 still writes the base field, from its stored zero.
                        tribIcms10.vBCFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas, '.');
                        tribIcms10.pFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas, '.');
                        tribIcms10.vFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas, '.');
                    }
                    // Handed back as the CST 10 group type, which the caller receives typed as
                    // object.
                    return tribIcms10;
                // Normal ICMS with a reduced base and no ST fields. A stored 2 pads to "20" and
                // lands here too.
                case "20":
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS20 tribIcms20 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS20();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcms20.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    tribIcms20.CST = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS20CST.Item20;
                    // Base, amount and rate are written unconditionally. As with CST 10, assigning
                    // the amount before the rate has no effect on element order.
                    tribIcms20.vBC = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas, '.');
                    tribIcms20.vICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas, '.');
                    tribIcms20.pICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas, '.');
                    // In CST 20 the base reduction is always written, even at zero. CST 90 and
                    // CSOSN 900 write it only when positive.
                    tribIcms20.pRedBC = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoBC, _decimal2casas, '.');
                    // The method check runs after the amounts are set. If it throws, those
                    // assignments are lost with the object, so this order cannot produce a partial
                    // group.
                    modBC = string.Format("Item{0}", nfeItem.Prod_IcmsModBaseCalculo);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS20ModBC), modBC))
                        throw new Exception("Modalidade da BC do ICMS CST 20 inválido!");
                    tribIcms20.modBC = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS20ModBC)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS20ModBC), modBC);
                    // The exempted amount and its reason go together. The reason code is validated
                    // only when an exempted amount is present, so a bad reason on an item with no
                    // exemption passes silently.
                    if (nfeItem.Prod_IcmsValorDes > 0M) {
                        // The amount is set before the reason is checked. A bad reason throws, and
                        // the object is dropped with the amount in it.
                        tribIcms20.vICMSDeson = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas, '.');
                        // A reason code of 9 gives "Item9", tested against the CST 20 reason enum.
                        // Each group has its own reason enum, so the accepted set is decided per
                        // group.
                        motDesICMS = string.Format("Item{0}", nfeItem.Prod_IcmsMotDes);
                        // The error names the product code so the user can find the offending
                        // item.
                        if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS20MotDesICMS), motDesICMS))
                            throw new Exception(string.Format("Produto {0} com motivo do ICMS desonerado inválido!", nfeItem.Prod_Codigo));
                        tribIcms20.motDesICMS = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS20MotDesICMS)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS20MotDesICMS), motDesICMS);
                    }
                    // Same rule as CST 10: the normal fund fields follow the base value.
                    if (nfeItem.Prod_IcmsValorBaseFCP > 0M) {
                        // Every fund field in this group uses two places.
                        tribIcms20.vBCFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCP, _decimal2casas, '.');
                        tribIcms20.pFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCP, _decimal2casas, '.');
                        tribIcms20.vFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP, _decimal2casas, '.');
                    }
                    return tribIcms20;
                // ST-only group. A stored 3 pads to "30" and lands here. Besides the ST fields it
                // can carry an exemption and the ST fund triple, but it has no normal fund fields.
                case "30":
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS30 tribIcms30 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS30();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcms30.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.Torig), orig);
                    tribIcms30.CST = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS30CST.Item30;
                    // CST 30 carries only ST fields and no normal base, rate or amount.
                    tribIcms30.vBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas, '.');
                    // Both ST amounts are set before the ST method is validated. A failing check
                    // discards them along with the object.
                    tribIcms30.vICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas, '.');
                    modBCST = string.Format("Item{0}", nfeItem.Prod_IcmsModBCST);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS30ModBCST), modBCST))
                        throw new Exception("Modalidade da BC do ICMS ST CST 30  inválido!");
                    tribIcms30.modBCST = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS30ModBCST)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS30ModBCST), modBCST);
                    // ST rate written unconditionally, with two places.
                    tribIcms30.pICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas, '.');
                    // Margin only for ST method code 4, here with two decimal places.
                    if (nfeItem.Prod_IcmsModBCST == 4)
                        tribIcms30.pMVAST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas, '.');
                    // The ST base reduction appears only for a positive percentage. Zero or a
                    // negative value leaves it unset.
                    if (nfeItem.Prod_IcmsPercRedBCST > 0M)
                        tribIcms30.pRedBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas, '.');
                    // Same exemption pairing as CST 20; a reason is read only when an amount is
                    // present.
                    if (nfeItem.Prod_IcmsValorDes > 0M) {
                        // Same order as CST 20: the amount goes in first, then the reason is built
                        // and validated against the CST 30 reason enum.
                        tribIcms30.vICMSDeson = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas, '.');
                        motDesICMS = string.Format("Item{0}", nfeItem.Prod_IcmsMotDes);
                        if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS30MotDesICMS), motDesICMS))
                            throw new Exception(string.Format("Produto {0} com motivo do ICMS desonerado inválido!", nfeItem.Prod_Codigo));
                        tribIcms30.motDesICMS = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS30MotDesICMS)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS30MotDesICMS), motDesICMS);
                    }
                    // The ST fund triple is gated on its value. The fund rate in this case is
                    // written with four decimal places.
                    if (nfeItem.Prod_IcmsValorFCPST > 0M) {
                        // Example: value 4.00, base 200.00 and rate 2.0000 write all three. The
                        // rate is formatted with four places while base and value keep two.
                        tribIcms30.vBCFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas, '.');
                        tribIcms30.pFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal4casas, '.');
                        tribIcms30.vFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas, '.');
                    }
                    return tribIcms30;
                case "40":
                    // CSTs 40, 41 and 50 share this one group type and differ only in the CST
                    // member set below. Only origin and an optional exemption are filled.
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40 tribIcms40 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40();
                    // Origin is validated even though these three codes carry no amounts, so a bad
                    // origin still stops the item.
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcms40.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    // 40, 41 and 50 share one group type, so the CST value assigned here is what
                    // tells them apart in the output.
                    tribIcms40.CST = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40CST.Item40;
                    // The exemption amount is optional here. Without a positive amount, no reason
                    // is read or validated.
                    if (nfeItem.Prod_IcmsValorDes > 0M) {
                        // Example: an exempted amount of 12.50 writes vICMSDeson and then requires
                        // a valid reason. An amount of 0 leaves both fields unset, and the reason
                        // is never read.
                        tribIcms40.vICMSDeson = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas, '.');
                        motDesICMS = string.Format("Item{0}", nfeItem.Prod_IcmsMotDes);
                        if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40MotDesICMS), motDesICMS))
                            throw new Exception(string.Format("Produto {0} com motivo do ICMS desonerado inválido!", nfeItem.Prod_Codigo));
                        tribIcms40.motDesICMS = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40MotDesICMS)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40MotDesICMS), motDesICMS);
                    }
                    return tribIcms40;
                // Padding applies only to one-character codes and none of them pads to 41, so only
                // a stored 41 reaches this case.
                case "41":
                    // CST 41 reuses the group type of CST 40.
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40 tribIcms41 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcms41.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.Torig), orig);
                    // Item41 comes from the CST 40 group's own CST enum, which matches the shared
                    // group type.
                    tribIcms41.CST = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40CST.Item41;
                    // Exemption handling repeats the CST 40 case and is checked against the same
                    // reason enum.
                    if (nfeItem.Prod_IcmsValorDes > 0M) {
                        tribIcms41.vICMSDeson = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas, '.');
                        motDesICMS = string.Format("Item{0}", nfeItem.Prod_IcmsMotDes);
                        if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40MotDesICMS), motDesICMS))
                            throw new Exception(string.Format("Produto {0} com motivo do ICMS desonerado inválido!", nfeItem.Prod_Codigo));
                        tribIcms41.motDesICMS = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40MotDesICMS)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40MotDesICMS), motDesICMS);
                    }
                    return tribIcms41;
                // A stored 5 pads to "50", so both 5 and 50 reach this case.
                case "50":
                    // CST 50 also reuses the group type of CST 40.
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40 tribIcms50 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcms50.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.Torig), orig);
                    // Item50 is taken from the same CST 40 group enum that 40 and 41 use.
                    tribIcms50.CST = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40CST.Item50;
                    // Exemption amount and reason follow the same rule as CSTs 40 and 41: both or
                    // neither.
                    if (nfeItem.Prod_IcmsValorDes > 0M) {
                        tribIcms50.vICMSDeson = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas, '.');
                        motDesICMS = string.Format("Item{0}", nfeItem.Prod_IcmsMotDes);
                        if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40MotDesICMS), motDesICMS))
                            throw new Exception(string.Format("Produto {0} com motivo do ICMS desonerado inválido!", nfeItem.Prod_Codigo));
                        tribIcms50.motDesICMS = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40MotDesICMS)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS40MotDesICMS), motDesICMS);
                    }
                    return tribIcms50;
                // Deferral group. No one-character code pads to 51, so only a stored 51 lands
                // here. It is the only group in this method that sets a Specified flag.
                case "51":
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS51 tribIcms51 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS51();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcms51.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.Torig), orig);
                    tribIcms51.CST = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS51CST.Item51;
                    modBC = string.Format("Item{0}", nfeItem.Prod_IcmsModBaseCalculo);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS51ModBC), modBC))
                        throw new Exception("Modalidade da BC do ICMS CST 51 inválido!");
                    tribIcms51.modBC = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS51ModBC)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS51ModBC), modBC);
                    // In the XmlSerializer pattern, a value-type member with a matching Specified
                    // flag is emitted only when the flag is true. Without this line modBC would be
                    // left out of the XML. The other groups set modBC without such a flag.
                    tribIcms51.modBCSpecified = true;
                    // Reduction, base, rate, operation amount, deferral rate, deferred amount and
                    // due amount are all written unconditionally, including zeros. The deferral
                    // percentage uses four decimal places.
                    tribIcms51.pRedBC = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoBC, _decimal2casas, '.');
                    // Base follows the reduction. Both use two places and both are written even
                    // when zero.
                    tribIcms51.vBC = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas, '.');
                    tribIcms51.pICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas, '.');
                    // Operation, deferred and due amounts are copied as stored. Nothing here
                    // checks that, for example, operation 100.00 minus deferred 33.33 equals due
                    // 66.67.
                    tribIcms51.vICMSOp = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorOperacao, _decimal2casas, '.');
                    tribIcms51.pDif = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercDif, _decimal4casas, '.');
                    tribIcms51.vICMSDif = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsDif, _decimal2casas, '.');
                    tribIcms51.vICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas, '.');
                    // Fund fields follow the fund base, with the rate at four decimal places in
                    // this case.
                    if (nfeItem.Prod_IcmsValorBaseFCP > 0M) {
                        // Example: fund base 500.00, rate 1.5000 and value 7.50 write all three.
                        // With base 0 none are written, even if rate and value are positive.
                        tribIcms51.vBCFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCP, _decimal2casas, '.');
                        tribIcms51.pFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCP, _decimal4casas, '.');
                        tribIcms51.vFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP, _decimal2casas, '.');
                    }
                    return tribIcms51;
                // A stored 6 pads to "60". Prod_RepasseIcmsST decides which of two group types is
                // returned, so the caller can receive either type for this one code.
                case "60":
                    // CST 60 has two forms. Without ST pass-through it uses the plain CST 60
                    // group. With pass-through it falls through to the ICMSST group below.
                    if (!nfeItem.Prod_RepasseIcmsST) {
                        Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS60 tribIcms60_1 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS60();
                        orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                        if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                            throw new Exception("Origem da mercadoria inválido!");
                        tribIcms60_1.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                        // The CST member comes from the plain CST 60 group's own enum, which is a
                        // separate enum from the ICMSST group's in the pass-through form.
                        tribIcms60_1.CST = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS60CST.Item60;
                        // Effective-rate fields and retained-ST fields are mutually exclusive
                        // here. The effective fields are used only for a final consumer
                        // (consumidorFinal == 1) and only when either a positive effective rate is
                        // present or optanteROTST is true. Otherwise the retained-ST fields are
                        // written, even when they are zero.
                        if ((nfeItem.Prod_IcmsPercAliquotaEfetivo > 0M || optanteROTST) && consumidorFinal == 1) {
                            // Effective reduction and rate use four decimal places; base and
                            // amount use two.
                            tribIcms60_1.pRedBCEfet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoValorBaseEfetivo, _decimal4casas, '.');
                            // Example: consumidorFinal 1, effective rate 0 and optanteROTST true
                            // still take this branch and write the effective rate as zero.
                            // consumidorFinal 0 with an effective rate of 12.0000 takes the
                            // retained branch instead.
                            tribIcms60_1.pICMSEfet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaEfetivo, _decimal4casas, '.');
                            // Effective base and amount are copied as stored. The amount is not
                            // derived from base and rate here.
                            tribIcms60_1.vBCEfet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseEfetivo, _decimal2casas, '.');
                            tribIcms60_1.vICMSEfet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorEfetivo, _decimal2casas, '.');
                        }
                        else {
                            // Retained ST base, rate, substitute amount and retained amount are
                            // written unconditionally in this branch. The rate has four decimal
                            // places.
                            tribIcms60_1.vBCSTRet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCRetST, _decimal2casas, '.');
                            // pST uses four places in this branch. The pass-through form below
                            // writes its zero pST with two.
                            tribIcms60_1.pST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaRetST, _decimal4casas, '.');
                            tribIcms60_1.vICMSSubstituto = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorRet, _decimal2casas, '.');
                            tribIcms60_1.vICMSSTRet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorRetST, _decimal2casas, '.');
                            // The retained fund triple is gated on the retained fund value only.
                            if (nfeItem.Prod_IcmsValorFCPRetST > 0M) {
                                // Example: retained fund value 3.00 writes base, rate and value,
                                // with the rate in four places. Value 0 writes none of them, even
                                // with a positive base or rate.
                                tribIcms60_1.vBCFCPSTRet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPRetST, _decimal2casas, '.');
                                tribIcms60_1.pFCPSTRet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPRetST, _decimal4casas, '.');
                                tribIcms60_1.vFCPSTRet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPRetST, _decimal2casas, '.');
                            }
                        }
                        // Only the fields of the chosen branch are set. The effective set and the
                        // retained set never both appear.
                        return tribIcms60_1;
                    }
                    // Pass-through form: every amount is written as zero rather than taken from
                    // the item. The group still requires these elements to be present.
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSST tribIcms60_2 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSST();
                    // Origin is still read and validated from the item in this form. Only the
                    // amounts are replaced by zeros.
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcms60_2.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    // This CST member belongs to the ICMSST group's own enum, not to the plain CST
                    // 60 enum.
                    tribIcms60_2.CST = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSTCST.Item60;
                    // The zeros go through the same helper as real amounts, so they come out in
                    // the same format as every other decimal field.
                    tribIcms60_2.vBCSTRet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(0M, _decimal2casas, '.');
                    tribIcms60_2.pST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(0M, _decimal2casas, '.');
                    tribIcms60_2.vICMSSubstituto = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(0M, _decimal2casas, '.');
                    tribIcms60_2.vICMSSTRet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(0M, _decimal2casas, '.');
                    // Destination base and amount are also forced to zero.
                    tribIcms60_2.vBCSTDest = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(0M, _decimal2casas, '.');
                    // With this the amounts are complete. No fund, effective or exemption field is
                    // set on this group.
                    tribIcms60_2.vICMSSTDest = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(0M, _decimal2casas, '.');
                    // The ICMSST group is returned under the same code, so a caller that switches
                    // on the returned type must handle it as well as the plain CST 60 type.
                    return tribIcms60_2;
                // A stored 7 pads to "70". This group combines reduced-base normal ICMS, ST, both
                // fund triples and an optional exemption.
                case "70":
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS70 tribIcms70 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS70();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcms70.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    tribIcms70.CST = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS70CST.Item70;
                    // CST 70 carries both normal ICMS and ST fields. Both method codes are
                    // validated, each with its own message.
                    modBC = string.Format("Item{0}", nfeItem.Prod_IcmsModBaseCalculo);
                    // The normal method is checked first, so with both codes invalid only this
                    // message is raised.
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS70ModBC), modBC))
                        throw new Exception("Modalidade da BC do ICMS CST 70 inválido!");
                    tribIcms70.modBC = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS70ModBC)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS70ModBC), modBC);
                    // Reduction, base, rate and amount are written unconditionally, even at zero.
                    tribIcms70.pRedBC = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoBC, _decimal2casas, '.');
                    // Base, rate and amount are copied without recomputation. A reduction of 20.00
                    // on a 100.00 operation does not change the stored vBC here.
                    tribIcms70.vBC = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas, '.');
                    tribIcms70.pICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas, '.');
                    tribIcms70.vICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas, '.');
                    // Normal fund fields follow the fund base.
                    if (nfeItem.Prod_IcmsValorBaseFCP > 0M) {
                        // Every field of the normal fund triple uses two places in this group,
                        // whereas in CST 51 the rate has four.
                        tribIcms70.vBCFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCP, _decimal2casas, '.');
                        tribIcms70.pFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCP, _decimal2casas, '.');
                        tribIcms70.vFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP, _decimal2casas, '.');
                    }
                    modBCST = string.Format("Item{0}", nfeItem.Prod_IcmsModBCST);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS70ModBCST), modBCST))
                        throw new Exception("Modalidade da BC do ICMS ST CST 70 inválido!");
                    tribIcms70.modBCST = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS70ModBCST)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS70ModBCST), modBCST);
                    // Margin only for ST method code 4, with two decimal places.
                    if (nfeItem.Prod_IcmsModBCST == 4)
                        tribIcms70.pMVAST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas, '.');
                    // The ST base reduction is optional here, while the normal reduction above is
                    // always written.
                    if (nfeItem.Prod_IcmsPercRedBCST > 0M)
                        tribIcms70.pRedBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas, '.');
                    // ST base, rate and amount are written unconditionally.
                    tribIcms70.vBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas, '.');
                    tribIcms70.pICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas, '.');
                    tribIcms70.vICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas, '.');
                    // The ST fund triple is gated on the fund value.
                    if (nfeItem.Prod_IcmsValorFCPST > 0M) {
                        // Example: fund value 0 with base 300.00 writes nothing. Value 6.00 writes
                        // base, rate and value.
                        tribIcms70.vBCFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas, '.');
                        tribIcms70.pFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas, '.');
                        tribIcms70.vFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas, '.');
                    }
                    // The exemption amount and its validated reason are written together or not at
                    // all.
                    if (nfeItem.Prod_IcmsValorDes > 0M) {
                        // As in CSTs 20 and 30, the amount is set before the reason is validated
                        // against this group's reason enum.
                        tribIcms70.vICMSDeson = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas, '.');
                        motDesICMS = string.Format("Item{0}", nfeItem.Prod_IcmsMotDes);
                        if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS70MotDesICMS), motDesICMS))
                            throw new Exception(string.Format("Produto {0} com motivo do ICMS desonerado inválido!", nfeItem.Prod_Codigo));
                        tribIcms70.motDesICMS = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS70MotDesICMS)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS70MotDesICMS), motDesICMS);
                    }
                    return tribIcms70;
                // A stored 9 pads to "90". This group has the same field families as CST 70, but
                // its normal reduction is optional and its ST fund is gated on the base.
                case "90":
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS90 tribIcms90 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS90();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcms90.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    tribIcms90.CST = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS90CST.Item90;
                    modBC = string.Format("Item{0}", nfeItem.Prod_IcmsModBaseCalculo);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS90ModBC), modBC))
                        throw new Exception("Modalidade da BC do ICMS CST 90 inválido!");
                    tribIcms90.modBC = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS90ModBC)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS90ModBC), modBC);
                    // Base written unconditionally. Only the reduction beside it is optional.
                    tribIcms90.vBC = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas, '.');
                    // In CST 90 the base reduction is optional and written only when positive.
                    if (nfeItem.Prod_IcmsPercReducaoBC > 0M)
                        tribIcms90.pRedBC = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoBC, _decimal2casas, '.');
                    // Rate and amount are always written, even at zero.
                    tribIcms90.pICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas, '.');
                    tribIcms90.vICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas, '.');
                    // Normal fund fields follow the fund base.
                    if (nfeItem.Prod_IcmsValorBaseFCP > 0M) {
                        // Normal fund triple, gated on its base and written with two places.
                        tribIcms90.vBCFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCP, _decimal2casas, '.');
                        tribIcms90.pFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCP, _decimal2casas, '.');
                        tribIcms90.vFCP = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP, _decimal2casas, '.');
                    }
                    // The ST method is validated after all the normal fields are set. A failure
                    // discards them with the object.
                    modBCST = string.Format("Item{0}", nfeItem.Prod_IcmsModBCST);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS90ModBCST), modBCST))
                        throw new Exception("Modalidade da BC do ICMS ST CST 90 inválido!");
                    tribIcms90.modBCST = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS90ModBCST)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS90ModBCST), modBCST);
                    // Margin only for ST method code 4.
                    if (nfeItem.Prod_IcmsModBCST == 4)
                        tribIcms90.pMVAST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas, '.');
                    // ST reduction written only when positive, as in the other ST groups.
                    if (nfeItem.Prod_IcmsPercRedBCST > 0M)
                        tribIcms90.pRedBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas, '.');
                    // ST base, rate and amount are written unconditionally.
                    tribIcms90.vBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas, '.');
                    tribIcms90.pICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas, '.');
                    tribIcms90.vICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas, '.');
                    // Unlike CSTs 10, 30 and 70, the ST fund triple here is gated on the fund base
                    // rather than on the fund value.
                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0M) {
                        // Example: base 200.00, rate 2.00 and value 0 still write all three, with
                        // the value as zero. Base 0 with value 4.00 writes none of them.
                        tribIcms90.vBCFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas, '.');
                        tribIcms90.pFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas, '.');
                        tribIcms90.vFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas, '.');
                    }
                    // Exemption amount and reason are written only when the amount is positive.
                    if (nfeItem.Prod_IcmsValorDes > 0M) {
                        // As in CSTs 20, 30 and 70, the amount is set before the reason is
                        // validated, and a bad reason throws.
                        tribIcms90.vICMSDeson = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorDes, _decimal2casas, '.');
                        motDesICMS = string.Format("Item{0}", nfeItem.Prod_IcmsMotDes);
                        if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS90MotDesICMS), motDesICMS))
                            throw new Exception(string.Format("Produto {0} com motivo do ICMS desonerado inválido!", nfeItem.Prod_Codigo));
                        tribIcms90.motDesICMS = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS90MotDesICMS)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMS90MotDesICMS), motDesICMS);
                    }
                    return tribIcms90;
                // Simplified-regime codes start here. These groups use CSOSN instead of CST.
                case "101":
                    // In some simplified-regime cases the CSOSN is set before the origin. A throw
                    // discards the object, so this order has no visible effect.
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN101 tribIcmssn101 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN101();
                    tribIcmssn101.CSOSN = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN101CSOSN.Item101;
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcmssn101.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    // The credit rate and credit amount are written unconditionally, even at zero.
                    tribIcmssn101.pCredSN = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliqCredSN, _decimal2casas, '.');
                    // The credit amount is copied as stored and is not derived from pCredSN here.
                    tribIcmssn101.vCredICMSSN = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorCredSN, _decimal2casas, '.');
                    return tribIcmssn101;
                // CSOSN 102, 103, 300 and 400 share this one group type, which holds only the
                // origin and the CSOSN.
                case "102":
                    // Group with origin and CSOSN only. No amount on the item is read.
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN102 tribIcmssn102_1 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN102();
                    // Item102 is one of four values of this group's CSOSN enum used in this
                    // method. That value alone tells 102, 103, 300 and 400 apart in the output.
                    tribIcmssn102_1.CSOSN = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN102CSOSN.Item102;
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcmssn102_1.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    return tribIcmssn102_1;
                // Padding touches only one-character codes, so only a stored 103 reaches this
                // case.
                case "103":
                    // CSOSN 103 reuses the group type of 102.
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN102 tribIcmssn102_2 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN102();
                    // Item103 is taken from the 102 group's CSOSN enum, because the group type is
                    // shared.
                    tribIcmssn102_2.CSOSN = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN102CSOSN.Item103;
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcmssn102_2.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    return tribIcmssn102_2;
                // ST group with simplified-regime credit. Only a stored 201 reaches it. It has no
                // normal base or rate fields.
                case "201":
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN201 tribIcmssn201 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN201();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcmssn201.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    tribIcmssn201.CSOSN = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN201CSOSN.Item201;
                    // The ST method is validated against the SN201 enum. The message says CST, but
                    // the code checked is a CSOSN.
                    modBCST = string.Format("Item{0}", nfeItem.Prod_IcmsModBCST);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN201ModBCST), modBCST))
                        throw new Exception("Modalidade da BC do ICMS ST CST 201 inválido!");
                    // As in the normal-regime cases, Parse follows an exact-name check and so
                    // resolves to the member just matched.
                    tribIcmssn201.modBCST = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN201ModBCST)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN201ModBCST), modBCST);
                    // Margin only for ST method code 4.
                    if (nfeItem.Prod_IcmsModBCST == 4)
                        tribIcmssn201.pMVAST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas, '.');
                    // Optional ST base reduction, written only when positive.
                    if (nfeItem.Prod_IcmsPercRedBCST > 0M)
                        tribIcmssn201.pRedBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas, '.');
                    // ST base, rate and amount are always written.
                    tribIcmssn201.vBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas, '.');
                    tribIcmssn201.pICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas, '.');
                    tribIcmssn201.vICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas, '.');
                    // Here each ST fund field is gated on its own value, so any subset of base,
                    // rate and value can appear.
                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0M)
                        tribIcmssn201.vBCFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas, '.');
                    // Example: base 100.00, rate 0 and value 2.00 write the base and the value but
                    // not the rate.
                    if (nfeItem.Prod_IcmsPercentualFCPST > 0M)
                        tribIcmssn201.pFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas, '.');
                    if (nfeItem.Prod_IcmsValorFCPST > 0M)
                        tribIcmssn201.vFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas, '.');
                    // Credit rate and amount are always written for 201, even at zero.
                    tribIcmssn201.pCredSN = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliqCredSN, _decimal2casas, '.');
                    // The credit amount is copied as stored and is not calculated from a base and
                    // the credit rate.
                    tribIcmssn201.vCredICMSSN = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorCredSN, _decimal2casas, '.');
                    return tribIcmssn201;
                // Only a stored 202 reaches this case.
                case "202":
                    // CSOSN 202 and 203 share this group type. It has no credit fields, unlike
                    // 201.
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN202 tribIcmssn202 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN202();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcmssn202.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    tribIcmssn202.CSOSN = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN202CSOSN.Item202;
                    modBCST = string.Format("Item{0}", nfeItem.Prod_IcmsModBCST);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN202ModBCST), modBCST))
                        throw new Exception("Modalidade da BC do ICMS ST CST 202 inválido!");
                    tribIcmssn202.modBCST = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN202ModBCST)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN202ModBCST), modBCST);
                    // The margin is written only when the raw ST method is 4, with two places, as
                    // in 201.
                    if (nfeItem.Prod_IcmsModBCST == 4)
                        tribIcmssn202.pMVAST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas, '.');
                    if (nfeItem.Prod_IcmsPercRedBCST > 0M)
                        tribIcmssn202.pRedBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas, '.');
                    // ST base, rate and amount are always written.
                    tribIcmssn202.vBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas, '.');
                    tribIcmssn202.pICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas, '.');
                    tribIcmssn202.vICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas, '.');
                    // Each ST fund field is gated independently, as in 201.
                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0M)
                        tribIcmssn202.vBCFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas, '.');
                    // Each fund field stands alone. A positive rate is written even when base and
                    // value are zero.
                    if (nfeItem.Prod_IcmsPercentualFCPST > 0M)
                        tribIcmssn202.pFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas, '.');
                    if (nfeItem.Prod_IcmsValorFCPST > 0M)
                        tribIcmssn202.vFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas, '.');
                    return tribIcmssn202;
                // Only a stored 203 reaches this case.
                case "203":
                    // CSOSN 203 reuses the group type of 202, including its ST-method enum.
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN202 tribIcmssn203 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN202();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcmssn203.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    // Item203 belongs to the 202 group's CSOSN enum, and it is the value that
                    // separates 203 output from 202 output.
                    tribIcmssn203.CSOSN = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN202CSOSN.Item203;
                    modBCST = string.Format("Item{0}", nfeItem.Prod_IcmsModBCST);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN202ModBCST), modBCST))
                        throw new Exception("Modalidade da BC do ICMS ST CST 203 inválido!");
                    tribIcmssn203.modBCST = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN202ModBCST)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN202ModBCST), modBCST);
                    if (nfeItem.Prod_IcmsModBCST == 4)
                        tribIcmssn203.pMVAST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas, '.');
                    if (nfeItem.Prod_IcmsPercRedBCST > 0M)
                        tribIcmssn203.pRedBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas, '.');
                    // ST base, rate and amount are always written, as in 202.
                    tribIcmssn203.vBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas, '.');
                    tribIcmssn203.pICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas, '.');
                    tribIcmssn203.vICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas, '.');
                    // Each ST fund field is gated independently, as in 202.
                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0M)
                        tribIcmssn203.vBCFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas, '.');
                    if (nfeItem.Prod_IcmsPercentualFCPST > 0M)
                        tribIcmssn203.pFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas, '.');
                    if (nfeItem.Prod_IcmsValorFCPST > 0M)
                        tribIcmssn203.vFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas, '.');
                    return tribIcmssn203;
                // Only a stored 300 reaches this case. The group carries origin and CSOSN only.
                case "300":
                    // CSOSN 300 reuses the group type of 102.
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN102 tribIcmssn300 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN102();
                    tribIcmssn300.CSOSN = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN102CSOSN.Item300;
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcmssn300.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    return tribIcmssn300;
                // Only a stored 400 reaches this case.
                case "400":
                    // CSOSN 400 reuses the group type of 102.
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN102 tribIcmssn400 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN102();
                    tribIcmssn400.CSOSN = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN102CSOSN.Item400;
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcmssn400.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    return tribIcmssn400;
                // Retained-ST or effective-rate group for the simplified regime. Only a stored 500
                // reaches it.
                case "500":
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN500 tribIcmssn500 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN500();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcmssn500.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    tribIcmssn500.CSOSN = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN500CSOSN.Item500;
                    // Same effective-versus-retained choice as the plain CST 60 group. The
                    // final-consumer flag must be 1, and either a positive effective rate or
                    // optanteROTST must hold.
                    if ((nfeItem.Prod_IcmsPercAliquotaEfetivo > 0M || optanteROTST) && consumidorFinal == 1) {
                        // Example: consumidorFinal 1 with an effective rate of 12.0000 writes
                        // reduction, rate, base and amount of the effective set. With
                        // consumidorFinal 0 the retained set is written instead, whatever the
                        // effective rate.
                        tribIcmssn500.pRedBCEfet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoValorBaseEfetivo, _decimal4casas, '.');
                        tribIcmssn500.pICMSEfet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaEfetivo, _decimal4casas, '.');
                        tribIcmssn500.vBCEfet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseEfetivo, _decimal2casas, '.');
                        tribIcmssn500.vICMSEfet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorEfetivo, _decimal2casas, '.');
                    }
                    else {
                        // Retained base, rate, substitute amount and retained amount are always
                        // written in this branch.
                        tribIcmssn500.vBCSTRet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCRetST, _decimal2casas, '.');
                        // Retained rate with four places; base and amounts with two.
                        tribIcmssn500.pST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaRetST, _decimal4casas, '.');
                        tribIcmssn500.vICMSSubstituto = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorRet, _decimal2casas, '.');
                        tribIcmssn500.vICMSSTRet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorRetST, _decimal2casas, '.');
                        // Unlike the CST 60 group, each retained fund field here is gated on its
                        // own value.
                        if (nfeItem.Prod_IcmsValorBaseFCPRetST > 0M)
                            tribIcmssn500.vBCFCPSTRet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPRetST, _decimal2casas, '.');
                        // Example: retained base 150.00, rate 0 and value 3.00 write base and
                        // value only. When a rate is present it uses four places.
                        if (nfeItem.Prod_IcmsPercentualFCPRetST > 0M)
                            tribIcmssn500.pFCPSTRet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPRetST, _decimal4casas, '.');
                        if (nfeItem.Prod_IcmsValorFCPRetST > 0M)
                            tribIcmssn500.vFCPSTRet = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPRetST, _decimal2casas, '.');
                    }
                    return tribIcmssn500;
                // Only a stored 900 reaches this case. It is the widest simplified-regime group
                // here, holding normal, ST, fund and credit fields.
                case "900":
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN900 tribIcmssn900 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN900();
                    orig = string.Format("Item{0}", nfeItem.Prod_IcmsOrig);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig))
                        throw new Exception("Origem da mercadoria inválido!");
                    tribIcmssn900.orig = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.Torig), orig);
                    tribIcmssn900.CSOSN = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN900CSOSN.Item900;
                    // CSOSN 900 carries the normal base and ST fields plus the credit fields. Both
                    // method codes are validated.
                    modBC = string.Format("Item{0}", nfeItem.Prod_IcmsModBaseCalculo);
                    // The normal method is checked before the ST method, so with both codes
                    // invalid only this message appears.
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN900ModBC), modBC))
                        throw new Exception("Modalidade da BC do ICMS CST 900 inválido!");
                    tribIcmssn900.modBC = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN900ModBC)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN900ModBC), modBC);
                    // Base always written. The reduction after it is written only when positive.
                    tribIcmssn900.vBC = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC, _decimal2casas, '.');
                    // Base reduction is written only when positive.
                    if (nfeItem.Prod_IcmsPercReducaoBC > 0M)
                        tribIcmssn900.pRedBC = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercReducaoBC, _decimal2casas, '.');
                    tribIcmssn900.pICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquota, _decimal2casas, '.');
                    // Rate and amount are copied as stored and are not recomputed from the base.
                    tribIcmssn900.vICMS = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor, _decimal2casas, '.');
                    modBCST = string.Format("Item{0}", nfeItem.Prod_IcmsModBCST);
                    if (!Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN900ModBCST), modBCST))
                        throw new Exception("Modalidade da BC do ICMS ST CST 900 inválido!");
                    tribIcmssn900.modBCST = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN900ModBCST)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeDetImpostoICMSICMSSN900ModBCST), modBCST);
                    // Margin only for ST method code 4.
                    if (nfeItem.Prod_IcmsModBCST == 4)
                        tribIcmssn900.pMVAST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercMargValAdST, _decimal2casas, '.');
                    if (nfeItem.Prod_IcmsPercRedBCST > 0M)
                        tribIcmssn900.pRedBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercRedBCST, _decimal2casas, '.');
                    // The ST rate is assigned before the ST base here. Element order in the output
                    // comes from the group class, not from this order.
                    tribIcmssn900.pICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercAliquotaST, _decimal2casas, '.');
                    tribIcmssn900.vBCST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBCST, _decimal2casas, '.');
                    tribIcmssn900.vICMSST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorST, _decimal2casas, '.');
                    // Each ST fund field is gated independently.
                    if (nfeItem.Prod_IcmsValorBaseFCPST > 0M)
                        tribIcmssn900.vBCFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBaseFCPST, _decimal2casas, '.');
                    // Fund rate written on its own condition. Base and value can each be absent
                    // while the rate is present.
                    if (nfeItem.Prod_IcmsPercentualFCPST > 0M)
                        tribIcmssn900.pFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercentualFCPST, _decimal2casas, '.');
                    if (nfeItem.Prod_IcmsValorFCPST > 0M)
                        tribIcmssn900.vFCPST = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCPST, _decimal2casas, '.');
                    // Credit rate and amount are always written, even at zero.
                    tribIcmssn900.pCredSN = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliqCredSN, _decimal2casas, '.');
                    // The credit amount is copied as stored, as in 201.
                    tribIcmssn900.vCredICMSSN = Jalritor.NF_e.UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorCredSN, _decimal2casas, '.');
                    return tribIcmssn900;
                // Any other code, including a one-character code that pads to an unlisted value,
                // yields null. The caller must handle that case.
                default:
                    // Null comes back before any origin check runs, so an unknown code never
                    // raises a validation error here. For example, a stored 8 pads to "80", which
                    // has no case, and yields null.
                    return null;
            }
        }
    }
}
