/*
 * Builds the XML string of a SAT CF-e sale from an NF-e entity and the SAT configuration. GerarCfe
 * fills the schema object graph section by section: identification, issuer, recipient, optional
 * delivery, one det entry per item, totals, payments and additional info. For each item's tax
 * block it calls CriarTag_envCFeInfCFeDetImposto, which chooses ISSQN or ICMS by the service flag
 * and picks the PIS and COFINS variants by CST code. The finished graph is serialized with the SAT
 * namespace and post-processed before it is returned. The only shared state is the three read-only
 * decimal-place counts, but GerarCfe rewrites payment codes on the input NF-e's payment list.
 */
using Evvavex.Util;
using Jalritor.NF_e.Entidade;
using Jalritor.SAT.Entidades;
using Jalritor.SAT.Schemas.CFeRecepcao;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;

namespace Jalritor.SAT.XML
{
    public class XmlCfeVenda
    {
        /// <summary>
        /// Decimal places passed to FormatHelper.ValorDecimalToString: 2 for money values and most
        /// rates, 3 for the unit price, 4 for quantities and PIS/COFINS rates.
        /// </summary>
        int _decimal2casas = 2;
        int _decimal3casas = 3;
        int _decimal4casas = 4;

        /// <summary>
        /// Returns the serialized CF-e XML; throws if any product description exceeds 120
        /// characters, and needs item sequence numbers 1..N with no gaps or repeats (see the det
        /// array below).
        /// </summary>
        public string GerarCfe(NFe entNfe, ConfiguracaoSat configuracaoSat)
        {
            CFe cfe = new CFe();
            envCFeInfCFe infCFe = new envCFeInfCFe();
            cfe.infCFe = infCFe;

            // A missing or empty layout version in the configuration falls back to "0.07".
            if (string.IsNullOrEmpty(configuracaoSat.VersaoLeiaute))
            {
                infCFe.versaoDadosEnt = "0.07";
            }
            else
            {
                infCFe.versaoDadosEnt = configuracaoSat.VersaoLeiaute;
            }

            envCFeInfCFeIde ide = new envCFeInfCFeIde();

            infCFe.ide = ide;
            // The ide block takes the software house CNPJ, AC signature and cash register number
            // straight from the configuration, without stripping any characters.
            ide.CNPJ = configuracaoSat.CnpjSoftwareHouse;
            ide.signAC = configuracaoSat.AssinaturaAC;
            ide.numeroCaixa = configuracaoSat.NumeroCaixa;

            envCFeInfCFeEmit emit = new envCFeInfCFeEmit();
            infCFe.emit = emit;
            // Issuer CNPJ and IE are reduced to their digits before they are stored.
            emit.CNPJ = TextoHelper.SomenteNumeros(entNfe.Emit_CNPJ);
            emit.IE = TextoHelper.SomenteNumeros(entNfe.Emit_InscricaoEstadual);

            // The municipal registration is written only when it is not the empty string.
            if (entNfe.Emit_InscricaoMunicipal != "")
                emit.IM = TextoHelper.SomenteNumeros(entNfe.Emit_InscricaoMunicipal);

            // Both ISSQN fields are fixed values for every CF-e this method builds.
            emit.cRegTribISSQN = "1";
            emit.indRatISSQN = "S";

            envCFeInfCFeDest dest = new envCFeInfCFeDest();
            infCFe.dest = dest;

            // Empty documents count as 0, so a recipient with neither CPF nor CNPJ gets no
            // identifying element, only the name. Convert.ToDecimal throws on text it cannot parse
            // as a number.
            decimal cpfDest = entNfe.Dest_CPF == "" ? 0 : Convert.ToDecimal(entNfe.Dest_CPF);
            decimal cnpjDest = entNfe.Dest_CNPJ == "" ? 0 : Convert.ToDecimal(entNfe.Dest_CNPJ);

            // CNPJ wins when both are present. The stored value is the original string left-padded
            // with zeros, e.g. CPF "1234567890" becomes "01234567890".
            if (cnpjDest > 0)
            {
                dest.ItemElementName = ItemChoiceType.CNPJ;
                dest.Item = entNfe.Dest_CNPJ.PadLeft(14, '0');
            }
            else if (cpfDest > 0)
            {
                dest.ItemElementName = ItemChoiceType.CPF;
                dest.Item = entNfe.Dest_CPF.PadLeft(11, '0');
            }

            dest.xNome = entNfe.Dest_NomeRazaoSocial;
            // The delivery block is created only when a delivery street is given; the state is
            // upper-cased, and a null state becomes an empty string.
            if (!string.IsNullOrEmpty(entNfe.Ent_Logradouro))
            {
                envCFeInfCFeEntrega entrega = new envCFeInfCFeEntrega();
                infCFe.entrega = entrega;
                entrega.xLgr = entNfe.Ent_Logradouro;
                entrega.nro = entNfe.Ent_Numero;
                entrega.xCpl = entNfe.Ent_Complemento;
                entrega.xBairro = entNfe.Ent_Bairro;
                entrega.xMun = entNfe.Ent_NomeMunicipio;
                entrega.UF = (entNfe.Ent_SiglaUF ?? "").ToUpper();
            }

            // Sized to the item count. Each item is stored at NumeroSequencialItem - 1, so a
            // number of 0 or above the count throws IndexOutOfRangeException, and a repeated
            // number overwrites one slot and leaves another null.
            infCFe.det = new envCFeInfCFeDet[entNfe.ListaItens.Count()];

            envCFeInfCFeDet det;
            envCFeInfCFeDetProd prod;
            envCFeInfCFeDetImposto imposto;
            string infAdProd;
            foreach (NFeItem nfeItem in entNfe.ListaItens)
            {
                det = new envCFeInfCFeDet();
                infCFe.det[nfeItem.NumeroSequencialItem - 1] = det;
                det.nItem = nfeItem.NumeroSequencialItem.ToString();
                prod = new envCFeInfCFeDetProd();
                det.prod = prod;
                prod.cProd = nfeItem.Prod_Codigo;

                // The barcode is kept only when its length is 8, 12, 13 or 14 and
                // CodigoBarrasHelper.Validar accepts it; otherwise cEAN stays unset.
                if (!string.IsNullOrEmpty(nfeItem.Prod_CodigoEAN))
                {
                    switch (nfeItem.Prod_CodigoEAN.Length)
                    {
                        case 8:
                        case 12:
                        case 13:
                        case 14:
                            if (NF_e.UtilNFe.CodigoBarrasHelper.Validar(nfeItem.Prod_CodigoEAN))
                                prod.cEAN = nfeItem.Prod_CodigoEAN;
                            break;
                    }
                }

                prod.xProd = nfeItem.Prod_Descricao;

                // Too-long descriptions are rejected, not cut, so one bad item aborts the whole
                // CF-e.
                if (prod.xProd.Length > 120)
                    throw new Exception("Descrição do produto [" + prod.xProd + "] excedeu o tamanho máximo de 120 caracteres permitidos no XML da CF-e.");

                prod.NCM = nfeItem.Prod_NCM;
                // string.Format("{0}") turns the CFOP into its plain string form.
                prod.CFOP = string.Format("{0}", nfeItem.Prod_CFOP);
                prod.uCom = nfeItem.Prod_UnidadeComercial;
                // Quantity uses 4 decimal places and unit price uses 3.
                prod.qCom = FormatHelper.ValorDecimalToString(nfeItem.Prod_QuantidadeComercial, _decimal4casas);
                prod.vUnCom = FormatHelper.ValorDecimalToString(nfeItem.Prod_ValorUnitario, _decimal3casas);
                // indRegra is always "A".
                prod.indRegra = "A";

                // vOutro is emitted only for a positive value; zero or negative leaves the element
                // out.
                if (nfeItem.Prod_ValorOutro > 0)
                    prod.vOutro = FormatHelper.ValorDecimalToString(nfeItem.Prod_ValorOutro, _decimal2casas);

                // The tax block is built from both the item and the whole NF-e, although the
                // helper only reads the item.
                imposto = CriarTag_envCFeInfCFeDetImposto(nfeItem, entNfe);
                det.imposto = new envCFeInfCFeDetImposto();
                det.imposto = imposto;

                // Additional product info is cut to its first 500 characters, trimmed, and left
                // out entirely (null) when nothing remains. For example, a 600-character text
                // keeps characters 0–499.
                infAdProd = nfeItem.Prod_InfoAdicionais ?? string.Empty;
                if (infAdProd.Length > 499)
                    infAdProd = infAdProd.Substring(0, 500);

                infAdProd = infAdProd.Trim();
                det.infAdProd = string.IsNullOrEmpty(infAdProd) ? null : infAdProd;
            }

            envCFeInfCFeTotal total = new envCFeInfCFeTotal();
            infCFe.total = total;

            // A positive total discount is written as a subtotal discount (vDescSubtot); zero or
            // negative writes no discount block.
            if (entNfe.Icms_ValorTotalDesconto > 0)
            {
                envCFeInfCFeTotalDescAcrEntr desc = new envCFeInfCFeTotalDescAcrEntr();
                total.DescAcrEntr = desc;
                desc.ItemElementName = ItemChoiceType1.vDescSubtot;
                desc.Item = FormatHelper.ValorDecimalToString(entNfe.Icms_ValorTotalDesconto, _decimal2casas);
            }

            // The approximate total tax value is always written, with 2 decimals.
            total.vCFeLei12741 = FormatHelper.ValorDecimalToString(entNfe.Icms_ValorTatalAproxTrib, _decimal2casas);

            envCFeInfCFePgto pgto = new envCFeInfCFePgto();
            infCFe.pgto = pgto;

            // Any payment code above 13 is overwritten with 99 on the caller's own
            // NFeFormaPagamento objects, before grouping. For example, code 20 becomes 99 and
            // merges with any existing 99 entries on the same card CNPJ.
            foreach (NFeFormaPagamento formaPgto in entNfe.ListaFormasPagamento)
            {
                if (formaPgto.FormaPagamento > 13)
                {
                    formaPgto.FormaPagamento = 99;
                }
            }

            // Payments with the same code and card CNPJ collapse into one MP whose value is their
            // sum. For example, two code-3 entries of 10.00 and 5.50 with the same CNPJ give one
            // MP with 15.50.
            var formasPagtoNfe = entNfe.ListaFormasPagamento.GroupBy(fp => new { fp.FormaPagamento, fp.Card_Cnpj })
                .Select(g => new { cMP = g.Key.FormaPagamento, cAdmC = g.Key.Card_Cnpj, vMP = g.Sum(x => x.Valor) }).ToList();

            // The index i walks pgto.MP in step with the grouped list, so each group fills exactly
            // one slot.
            pgto.MP = new envCFeInfCFePgtoMP[formasPagtoNfe.Count()];
            int i = 0;

            foreach (var formaPgto in formasPagtoNfe)
            {
                envCFeInfCFePgtoMP mp = new envCFeInfCFePgtoMP();
                pgto.MP[i] = mp;
                // The payment code is left-padded to two digits, e.g. 3 becomes "03" and 99 stays
                // "99".
                pgto.MP[i].cMP = formaPgto.cMP.ToString().PadLeft(2, '0');
                pgto.MP[i].vMP = FormatHelper.ValorDecimalToString(formaPgto.vMP, _decimal2casas);

                // A card administrator code is looked up only when the grouped card CNPJ is not
                // null; an empty string still triggers the lookup.
                if (formaPgto.cAdmC != null)
                {
                    CredenciadoraCartaoCredito credenciadora = new CredenciadoraCartaoCredito();
                    pgto.MP[i].cAdmC = credenciadora.PegarCodigo(formaPgto.cAdmC);
                }

                i++;
            }

            infCFe.infAdic = CriarTagInfAdic(entNfe);

            // The object graph is serialized under the SAT namespace and written out through an
            // XmlWriter into an in-memory StringWriter.
            XmlDocument docXml = Serializacao.Serializar<CFe>(cfe, "http://www.fazenda.sp.gov.br/sat");
            StringWriter strWriter = new StringWriter();
            XmlWriter xmlWriter = XmlWriter.Create(strWriter);
            docXml.WriteTo(xmlWriter);
            // Flush pushes the writer's buffered output into the StringWriter; without it the
            // string read next could be missing its end.
            xmlWriter.Flush();
            // The raw XML text goes through Util.AjustarCamposXML before being returned.
            string xml = Util.AjustarCamposXML(strWriter.GetStringBuilder().ToString());

            return xml;
        }

        /// <summary>
        /// Always returns an infAdic object. infCpl stays unset when both texts are null or empty.
        /// </summary>
        private envCFeInfCFeInfAdic CriarTagInfAdic(NFe entNfe)
        {
            envCFeInfCFeInfAdic entInfAdic = new envCFeInfCFeInfAdic();

            if (entNfe.Info_Complementares != string.Empty && entNfe.Info_Complementares != null)
                entInfAdic.infCpl = entNfe.Info_Complementares;

            // The delivery address is placed before the complementary info with a space between.
            // For example, "Rua A, 10" and "Obs" give "Rua A, 10 Obs"; with no complementary info
            // the result ends in a trailing space, because Format writes null as empty.
            if (entNfe.Info_EnderecoEntrega != string.Empty && entNfe.Info_EnderecoEntrega != null)
                entInfAdic.infCpl = string.Format("{0} {1}", entNfe.Info_EnderecoEntrega, entInfAdic.infCpl);

            return entInfAdic;
        }

        /// <summary>
        /// The item's own approximate tax value always goes into vItem12741, whatever type of tax
        /// block follows.
        /// </summary>
        private envCFeInfCFeDetImposto CriarTag_envCFeInfCFeDetImposto(NFeItem nfeItem, NFe entNfe)
        {
            envCFeInfCFeDetImposto entCFeImposto = new envCFeInfCFeDetImposto();

            entCFeImposto.vItem12741 = FormatHelper.ValorDecimalToString(nfeItem.Prod_ValorTotalTributos, _decimal2casas);

            // Service items put the ISSQN object directly in Item, while goods wrap the ICMS
            // variant in an ICMS element. When no ICMS variant matches the CST, Item stays unset.
            if (nfeItem.Prod_Servico)
            {
                var issqn = CriarTagISSQN(nfeItem);
                if (issqn != null)
                {
                    entCFeImposto.Item = issqn;
                }
            }
            else
            {
                var icms = CriarTagICMS(nfeItem);
                if (icms != null)
                {
                    envCFeInfCFeDetImpostoICMS entCFeICMs = new envCFeInfCFeDetImpostoICMS();
                    entCFeICMs.Item = icms;
                    entCFeImposto.Item = entCFeICMs;
                }
            }

            // The PIS and COFINS wrappers are always created; an unmapped CST leaves their inner
            // Item null.
            var pis = CriarTagPis(nfeItem);
            entCFeImposto.PIS = new envCFeInfCFeDetImpostoPIS();
            entCFeImposto.PIS.Item = pis;

            var cofins = CriarTagCofins(nfeItem);
            entCFeImposto.COFINS = new envCFeInfCFeDetImpostoCOFINS();
            entCFeImposto.COFINS.Item = cofins;

            return entCFeImposto;
        }

        /// <summary>
        /// The deduction is always zero. The rate uses 2 decimals, and the municipality, service
        /// list and incentive codes are copied as plain strings.
        /// </summary>
        private object CriarTagISSQN(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoISSQN entIssqn = new envCFeInfCFeDetImpostoISSQN();
            entIssqn.vDeducISSQN = FormatHelper.ValorDecimalToString((decimal)0.00, _decimal2casas);
            entIssqn.vAliq = FormatHelper.ValorDecimalToString(nfeItem.Prod_Issqn_ValorAliquota, _decimal2casas);
            entIssqn.cMunFG = nfeItem.Prod_Issqn_CodMunGerador.ToString();
            entIssqn.cListServ = string.Format("{0}", nfeItem.Prod_Issqn_CodListServ);
            entIssqn.indIncFisc = string.Format("{0}", nfeItem.Prod_Issqn_IndIncentivo);
            return entIssqn;
        }

        /// <summary>
        /// Returns null unless the COFINS ST rate is positive. Items and ItemsElementName are
        /// parallel arrays: index 0 holds the base (vBC) and index 1 the rate (pCOFINS).
        /// </summary>
        private object CriarTagCofinsST(NFeItem nfeItem)
        {
            if (nfeItem.Prod_CofinsST_PercAliquota > 0)
            {
                envCFeInfCFeDetImpostoCOFINSST entCofinsST = new envCFeInfCFeDetImpostoCOFINSST();
                IList<string> lstItens = new List<string>();
                IList<ItemsChoiceType3> lstItensChoice = new List<ItemsChoiceType3>();
                lstItens.Add(FormatHelper.ValorDecimalToString(nfeItem.Prod_CofinsST_ValorBC, _decimal2casas));
                lstItensChoice.Add(ItemsChoiceType3.vBC);
                lstItens.Add(FormatHelper.ValorDecimalToString(nfeItem.Prod_CofinsST_PercAliquota, _decimal2casas));
                lstItensChoice.Add(ItemsChoiceType3.pCOFINS);
                entCofinsST.Items = lstItens.ToArray();
                entCofinsST.ItemsElementName = lstItensChoice.ToArray();
                return entCofinsST.Items.ToArray();
            }
            return null;
        }

        /// <summary>
        /// Maps the item's COFINS CST to a variant: 1, 2, 5 give the rate form; 3 gives the
        /// quantity form; 4 and 6–9 give the non-taxed form; 49 gives SN; 99 gives Outr. Any other
        /// code returns null.
        /// </summary>
        private object CriarTagCofins(NFeItem nfeItem)
        {
            switch (nfeItem.Prod_CofinsCst)
            {
                case 1:
                case 2:
                case 5:
                    return CriarTagCofinsAliq(nfeItem);

                case 3:
                    return CriarTagCofinsQtde(nfeItem);

                case 4:
                case 6:
                case 7:
                case 8:
                case 9:
                    return CriarTagCofinsNT(nfeItem);

                case 49:
                    return CriarTagCofinsSN(nfeItem);

                case 99:
                    return CriarTagCofinsOutr(nfeItem);

            }

            return null;
        }

        /// <summary>
        /// The CST is left-padded to two digits, e.g. 1 becomes "01". The base uses 2 decimals and
        /// the rate 4.
        /// </summary>
        private object CriarTagCofinsAliq(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoCOFINSCOFINSAliq entCofinsAliq = new envCFeInfCFeDetImpostoCOFINSCOFINSAliq();
            entCofinsAliq.CST = string.Format("{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            entCofinsAliq.vBC = FormatHelper.ValorDecimalToString(nfeItem.Prod_CofinsAliq_ValorBC, _decimal2casas);
            entCofinsAliq.pCOFINS = FormatHelper.ValorDecimalToString(nfeItem.Prod_CofinsAliq_PercAliquota, _decimal4casas);
            return entCofinsAliq;
        }

        /// <summary>
        /// The quantity base and the per-unit rate both use 4 decimals.
        /// </summary>
        private object CriarTagCofinsQtde(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoCOFINSCOFINSQtde entCofinsQtde = new envCFeInfCFeDetImpostoCOFINSCOFINSQtde();            
            entCofinsQtde.CST = string.Format("{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            entCofinsQtde.qBCProd = FormatHelper.ValorDecimalToString(nfeItem.Prod_CofinsQ_QuantBCProd, _decimal4casas);
            entCofinsQtde.vAliqProd = FormatHelper.ValorDecimalToString(nfeItem.Prod_CofinsQ_ValorAliProd, _decimal4casas);
            return entCofinsQtde;
        }

        /// <summary>
        /// The non-taxed and SN variants carry only the two-digit CST.
        /// </summary>
        private object CriarTagCofinsNT(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoCOFINSCOFINSNT entCofinsNT = new envCFeInfCFeDetImpostoCOFINSCOFINSNT();
            entCofinsNT.CST = string.Format("{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            return entCofinsNT;
        }

        private object CriarTagCofinsSN(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoCOFINSCOFINSSN entCofinsSN = new envCFeInfCFeDetImpostoCOFINSCOFINSSN();
            entCofinsSN.CST = string.Format("{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            return entCofinsSN;
        }

        /// <summary>
        /// Values and element names are added in matching order, so index 0 pairs with vBC and
        /// index 1 with pCOFINS; reordering one list without the other would mislabel the values.
        /// </summary>
        private object CriarTagCofinsOutr(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoCOFINSCOFINSOutr entCofinsOutr = new envCFeInfCFeDetImpostoCOFINSCOFINSOutr();
            entCofinsOutr.CST = string.Format("{0}", nfeItem.Prod_CofinsCst.ToString().PadLeft(2, '0'));
            IList<string> lstItens = new List<string>();
            IList<ItemsChoiceType2> lstItensChoice = new List<ItemsChoiceType2>();
            lstItens.Add(FormatHelper.ValorDecimalToString(nfeItem.Prod_PisOut_ValorBC, _decimal2casas));
            lstItensChoice.Add(ItemsChoiceType2.vBC);
            lstItens.Add(FormatHelper.ValorDecimalToString(nfeItem.Prod_CofinsOut_PercAliq, _decimal4casas));
            lstItensChoice.Add(ItemsChoiceType2.pCOFINS);
            entCofinsOutr.Items = lstItens.ToArray();
            entCofinsOutr.ItemsElementName = lstItensChoice.ToArray();
            return entCofinsOutr;
        }

        /// <summary>
        /// Same shape as the COFINS rate form: two-digit CST, base with 2 decimals, rate with 4.
        /// </summary>
        private object CriarTagPISAliq(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoPISPISAliq pisAliq = new envCFeInfCFeDetImpostoPISPISAliq();
            pisAliq.CST = string.Format("{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            pisAliq.vBC = FormatHelper.ValorDecimalToString(nfeItem.Prod_PisAliq_ValorBC, _decimal2casas);
            pisAliq.pPIS = FormatHelper.ValorDecimalToString(nfeItem.Prod_PisAliq_PercAliquota, _decimal4casas);
            return pisAliq;
        }

        private object CriarTagPISQtde(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoPISPISQtde pisQtde = new envCFeInfCFeDetImpostoPISPISQtde();
            pisQtde.CST = string.Format("{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            pisQtde.qBCProd = FormatHelper.ValorDecimalToString(nfeItem.Prod_PisQ_QuantBCProd, _decimal4casas);
            pisQtde.vAliqProd = FormatHelper.ValorDecimalToString(nfeItem.Prod_PisQ_ValorAliquota, _decimal4casas);
            return pisQtde;
        }

        private object CriarTagPISNt(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoPISPISNT pisNT = new envCFeInfCFeDetImpostoPISPISNT();
            pisNT.CST = string.Format("{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            return pisNT;
        }

        private object CriarTagPISSN(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoPISPISSN entPisSN = new envCFeInfCFeDetImpostoPISPISSN();
            entPisSN.CST = string.Format("{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            return entPisSN;
        }

        /// <summary>
        /// Builds the parallel Items/ItemsElementName arrays with vBC at index 0 and pPIS at index
        /// 1.
        /// </summary>
        private object CriarTagPISOutr(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoPISPISOutr pisOutr = new envCFeInfCFeDetImpostoPISPISOutr();
            pisOutr.CST = string.Format("{0}", nfeItem.Prod_PisCst.ToString().PadLeft(2, '0'));
            IList<string> lstItens = new List<string>();
            IList<ItemsChoiceType> lstItensChoice = new List<ItemsChoiceType>();
            lstItens.Add(FormatHelper.ValorDecimalToString(nfeItem.Prod_PisOut_ValorBC, _decimal2casas));
            lstItensChoice.Add(ItemsChoiceType.vBC);
            lstItens.Add(FormatHelper.ValorDecimalToString(nfeItem.Prod_PisOut_PercAliquota, _decimal4casas));
            lstItensChoice.Add(ItemsChoiceType.pPIS);
            pisOutr.Items = lstItens.ToArray();
            pisOutr.ItemsElementName = lstItensChoice.ToArray();
            return pisOutr;
        }

        /// <summary>
        /// Uses the same CST mapping as CriarTagCofins, applied to the PIS CST. Codes outside the
        /// listed cases return null.
        /// </summary>
        private object CriarTagPis(NFeItem nfeItem)
        {
            switch (nfeItem.Prod_PisCst)
            {
                case 1:
                case 2:
                case 5:
                    return CriarTagPISAliq(nfeItem);

                case 3:
                    return CriarTagPISQtde(nfeItem);

                case 4:
                case 6:
                case 7:
                case 8:
                case 9:
                    return CriarTagPISNt(nfeItem);

                case 49:
                    return CriarTagPISSN(nfeItem);

                case 99:
                    return CriarTagPISOutr(nfeItem);
            }
            return null;
        }

        /// <summary>
        /// Returns null unless the PIS ST rate is positive; otherwise the base and the rate are
        /// paired with vBC and pPIS.
        /// </summary>
        private envCFeInfCFeDetImpostoPISST CriarTagPisST(NFeItem nfeItem)
        {
            if (nfeItem.Prod_PisST_PercAliquota > 0)
            {
                envCFeInfCFeDetImpostoPISST entPisST = new envCFeInfCFeDetImpostoPISST();
                IList<string> lstItens = new List<string>();
                IList<ItemsChoiceType1> lstItensChoice = new List<ItemsChoiceType1>();
                lstItens.Add(FormatHelper.ValorDecimalToString(nfeItem.Prod_PisST_ValorBC, _decimal2casas));
                lstItensChoice.Add(ItemsChoiceType1.vBC);
                lstItens.Add(FormatHelper.ValorDecimalToString(nfeItem.Prod_PisST_PercAliquota, _decimal4casas));
                lstItensChoice.Add(ItemsChoiceType1.pPIS);
                entPisST.Items = lstItens.ToArray();
                entPisST.Items = lstItens.ToArray();
                entPisST.ItemsElementName = lstItensChoice.ToArray();                
                return entPisST;
            }
            return null;
        }

        private object CriarTagICMS(NFeItem nfeItem)
        {
            // The CST is padded on the right, so single digits gain a trailing zero: 0 becomes
            // "00", 4 becomes "40", 6 becomes "60". Three-digit values such as 102 or 900 pass
            // through unchanged. The result drives the variant choice below, and null comes back
            // for anything unlisted.
            string CST = nfeItem.Prod_IcmsCst.ToString().PadRight(2, '0');

            switch (CST)
            {
                case "00":
                case "20":
                case "90":
                    return CriarTagIcms00(nfeItem);

                case "40":
                case "41":
                case "60":
                    return CriarTagIcms40(nfeItem);

                case "102":
                case "300":
                case "400":
                case "500":
                    return CriarTagIcms102(nfeItem);

                case "900":
                    return CriarTagIcsm900(nfeItem);

                default:
                    return null;
            }
        }

        /// <summary>
        /// The CSOSN is right-padded to three characters, so 9 becomes "900". The ICMS rate uses 2
        /// decimals.
        /// </summary>
        private object CriarTagIcsm900(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoICMSICMSSN900 entICMSSN900 = new envCFeInfCFeDetImpostoICMSICMSSN900();
            entICMSSN900.Orig = string.Format("{0}", nfeItem.Prod_IcmsOrig);
            entICMSSN900.CSOSN = nfeItem.Prod_IcmsCst.ToString().PadRight(3, '0');
            entICMSSN900.pICMS = FormatHelper.ValorDecimalToString(nfeItem.Prod_IcmsAliquota, _decimal2casas);
            return entICMSSN900;
        }

        /// <summary>
        /// Carries only the origin and the right-padded two-character CST, with no rate.
        /// </summary>
        private static object CriarTagIcms40(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoICMSICMS40 entICMS40 = new envCFeInfCFeDetImpostoICMSICMS40();
            entICMS40.Orig = string.Format("{0}", nfeItem.Prod_IcmsOrig);
            entICMS40.CST = nfeItem.Prod_IcmsCst.ToString().PadRight(2, '0');
            return entICMS40;
        }

        /// <summary>
        /// Writes the origin, the right-padded CST and the ICMS rate with 2 decimals. It is used
        /// for the "00", "20" and "90" cases.
        /// </summary>
        private object CriarTagIcms00(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoICMSICMS00 entICMS00 = new envCFeInfCFeDetImpostoICMSICMS00();
            entICMS00.Orig = string.Format("{0}", nfeItem.Prod_IcmsOrig);
            entICMS00.CST = nfeItem.Prod_IcmsCst.ToString().PadRight(2, '0');
            entICMS00.pICMS = FormatHelper.ValorDecimalToString(nfeItem.Prod_IcmsAliquota, _decimal2casas);
            return entICMS00;
        }

        /// <summary>
        /// Carries only the origin and the CSOSN, right-padded to three characters. It is used for
        /// the "102", "300", "400" and "500" cases.
        /// </summary>
        private static object CriarTagIcms102(NFeItem nfeItem)
        {
            envCFeInfCFeDetImpostoICMSICMSSN102 entICMS102 = new envCFeInfCFeDetImpostoICMSICMSSN102();
            entICMS102.Orig = string.Format("{0}", nfeItem.Prod_IcmsOrig);
            entICMS102.CSOSN = nfeItem.Prod_IcmsCst.ToString().PadRight(3, '0');
            return entICMS102;
        }
    }
}
