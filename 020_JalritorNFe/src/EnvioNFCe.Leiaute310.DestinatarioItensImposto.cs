/*
 * Builds the recipient (dest) and item (det) groups of an NFC-e in the 3.10 layout from an
 * Entidade.NFe. CriarTag_TNFeInfNFeDet walks ListaItens, fills each item's product data, and calls
 * CriarTag_TNFeInfNFeDetImposto. That method puts ICMS, IPI and ISSQN into one Items array and
 * sets PIS and COFINS by CST code. Numeric codes from the entity become schema enum members by
 * prefixing "Item" to the code and parsing the name, so a code with no matching member throws.
 * When amb is TAmb.Item2, the recipient name and every product description are replaced by fixed
 * homologation texts.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.NF_e.Schemas.leiauteNFe_v3_10;

namespace Jalritor.NF_e
{
    public partial class EnvioNFCe
    {
        /// <summary>
        /// Criar a Tag F do xml.
        /// </summary>
        private TNFeInfNFeDest CriarTag_TNFeInfNFeDest(Entidade.NFe nfce, TAmb amb)
        {
            // An empty string counts as zero; any other non-numeric text makes Convert.ToDecimal
            // throw, which stops the whole build.
            var dest_CPF = nfce.Dest_CPF == "" ? decimal.Zero : Convert.ToDecimal(nfce.Dest_CPF);
            var dest_CNPJ = nfce.Dest_CNPJ == "" ? decimal.Zero : Convert.ToDecimal(nfce.Dest_CNPJ);
            // With neither document number set, no dest group is produced and the caller receives
            // null.
            if (dest_CNPJ == decimal.Zero && dest_CPF == decimal.Zero)
                return null;

            var dest = new TNFeInfNFeDest();
            // CNPJ takes priority: if both numbers are positive, only the CNPJ is written and the
            // CPF is ignored.
            if (dest_CNPJ > decimal.Zero)
            {
                dest.ItemElementName = ItemChoiceType3.CNPJ;
                // The original string is padded, not the decimal, so "1234567890123" becomes
                // "01234567890123".
                dest.Item = nfce.Dest_CNPJ.PadLeft(14, '0');
            }
            else
            {
                dest.ItemElementName = ItemChoiceType3.CPF;
                // CPF is left-padded to 11 digits, so "1234567890" becomes "01234567890".
                dest.Item = nfce.Dest_CPF.PadLeft(11, '0');
            }

            dest.xNome = nfce.Dest_NomeRazaoSocial;
            // In the Item2 environment, the real name is replaced by the fixed homologation text.
            if (amb == TAmb.Item2)
                dest.xNome = "NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";

            // An indicator of 1 yields "Item1"; a value with no matching TNFeInfNFeDestIndIEDest
            // member makes Enum.Parse throw.
            var schemaValue = $"Item{nfce.Dest_IndicadorIE}";
            dest.indIEDest = (TNFeInfNFeDestIndIEDest)Enum.Parse(typeof(TNFeInfNFeDestIndIEDest), schemaValue);
            // The state registration is written only for indicator Item1; for other indicators the
            // IE element is left null.
            if (dest.indIEDest == TNFeInfNFeDestIndIEDest.Item1)
                dest.IE = nfce.Dest_InscricaoEstadual;

            // The address group is emitted only when a street is given; the other address fields
            // are copied as they are, without checks.
            if (!string.IsNullOrEmpty(nfce.Dest_Logradouro))
            {
                var enderDest = dest.enderDest = new TEndereco();
                enderDest.xLgr = nfce.Dest_Logradouro;
                enderDest.nro = nfce.Dest_Numero;
                enderDest.xBairro = nfce.Dest_Bairro;
                if (!string.IsNullOrEmpty(nfce.Dest_Complemento))
                    enderDest.xCpl = nfce.Dest_Complemento;
                enderDest.cMun = nfce.Dest_CodMunicipio.ToString();
                enderDest.xMun = nfce.Dest_NomeMunicipio;
                // The state abbreviation must match a TUf member name exactly; for example "SP"
                // parses to TUf.SP, and an unknown abbreviation throws.
                var e = (TUf)Enum.Parse(typeof(TUf), nfce.Dest_SiglaUF);
                enderDest.UF = e;
                // The postal code is written for every UF except EX.
                if (enderDest.UF != TUf.EX)
                    enderDest.CEP = nfce.Dest_CEP;
            }

            return dest;
        }

        private TNFeInfNFeDet[] CriarTag_TNFeInfNFeDet(Entidade.NFe nfce, TAmb amb)
        {
            // Builds one det per entry of ListaItens, in list order; an empty list gives an empty
            // array.
            IList<TNFeInfNFeDet> listaDet = new List<TNFeInfNFeDet>();
            int item = 1;
            foreach (var nfeItem in nfce.ListaItens)
            {
                var det = new TNFeInfNFeDet();
                // Item numbers start at 1 and rise by one per item, independent of any numbering
                // in the entity.
                det.nItem = item.ToString();
                var prod = det.prod = new TNFeInfNFeDetProd();

                //1
                prod.cProd = nfeItem.Prod_Codigo;

                #region cEAN

                //2
                string cEan = string.Empty;
                // A barcode is kept only if its length is 8, 12, 13 or 14 and
                // CodigoBarrasHelper.Validar accepts it; otherwise cEAN is written as an empty
                // string.
                if (!string.IsNullOrEmpty(nfeItem.Prod_CodigoEAN))
                {
                    switch (nfeItem.Prod_CodigoEAN.Length)
                    {
                        case 8:
                        case 12:
                        case 13:
                        case 14:
                            if (UtilNFe.CodigoBarrasHelper.Validar(nfeItem.Prod_CodigoEAN))
                            {
                                cEan = nfeItem.Prod_CodigoEAN;
                            }
                            break;
                    }
                }
                // cEAN is always assigned, possibly empty, so the element is never left null.
                prod.cEAN = cEan;

                #endregion cEAN

                #region cEANTrib

                //3
                prod.cEANTrib = string.IsNullOrEmpty(nfeItem.Prod_CodEANTrib) ?
                            string.Empty : nfeItem.Prod_CodEANTrib;

                #endregion cEANTrib

                //4
                prod.xProd = nfeItem.Prod_Descricao;
                // Same homologation substitution as the recipient name, applied to every item
                // description.
                if (amb == TAmb.Item2)
                    prod.xProd = "NOTA FISCAL EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";

                //5
                prod.NCM = nfeItem.Prod_NCM;
                // EXTIPI stays null, and so is omitted, when no code is given.
                if (!string.IsNullOrEmpty(nfeItem.Prod_CodigoExTIPI))
                    prod.EXTIPI = nfeItem.Prod_CodigoExTIPI;

                #region CEST

                // A CEST that is present but not exactly 7 characters throws and aborts the whole
                // note, naming the product code in the message.
                if (!string.IsNullOrEmpty(nfeItem.Prod_CEST))
                {
                    if (nfeItem.Prod_CEST.Length != 7)
                        throw new Exception("O CEST informado no produto [" + nfeItem.Prod_Codigo + "] é inválido. Ele deve possuir 7 caracteres!");
                    prod.CEST = nfeItem.Prod_CEST;
                }

                #endregion CEST

                //6,7
                var cfop = $"Item{nfeItem.Prod_CFOP}";
                // A CFOP of 5102 becomes "Item5102"; a CFOP without a TCfop member makes
                // Enum.Parse throw.
                prod.CFOP = (TCfop)Enum.Parse(typeof(TCfop), cfop);
                // Quantities below are formatted with _decimal4casas, unit values with
                // _decimal8casas and totals with _decimal2casas, all with '.' as the separator.
                prod.uCom = nfeItem.Prod_UnidadeComercial;

                //8
                prod.qCom = UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_QuantidadeComercial, _decimal4casas, '.');

                //9
                prod.vUnCom = UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorUnitario, _decimal8casas, '.');

                //10
                prod.vProd = UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorTotalProdutos, _decimal2casas, '.');

                //11
                prod.uTrib = string.IsNullOrEmpty(nfeItem.Prod_UnidadeTributavel) ?
                            string.Empty : nfeItem.Prod_UnidadeTributavel;

                //12
                prod.qTrib = UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_QuantidadeTributavel, _decimal4casas, '.');

                //13
                prod.vUnTrib = UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorUnitarioTrib, _decimal8casas, '.');

                //14
                prod.vFrete = nfeItem.Prod_ValorTotalFrete == decimal.Zero ? null : UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorTotalFrete, _decimal2casas, '.');

                //15
                if (nfeItem.Prod_ValorTotalDesconto > decimal.Zero)
                    prod.vDesc = UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorTotalDesconto, _decimal2casas, '.');

                //16
                if (nfeItem.Prod_ValorOutro > decimal.Zero)
                    prod.vOutro = UtilNFe.ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorOutro, _decimal2casas, '.');

                // The total indicator follows the same "Item" + code parsing rule as CFOP.
                var indTot = $"Item{nfeItem.Prod_IndicadorTotal}";
                //17
                prod.indTot = (TNFeInfNFeDetProdIndTot)Enum.Parse(typeof(TNFeInfNFeDetProdIndTot), indTot);

                //18
                if (!string.IsNullOrEmpty(nfeItem.Prod_NumeroPedidoCompra))
                {
                    // The order number and the order item number are set together, and only when
                    // the order number is non-empty.
                    prod.xPed = nfeItem.Prod_NumeroPedidoCompra;
                    // nItemPed is copied even if it is empty, as long as xPed is present.
                    prod.nItemPed = nfeItem.Prod_ItemPedidoCompra;
                }

                //19
                var infAd = nfeItem.Prod_InfoAdicionais == null ? string.Empty : nfeItem.Prod_InfoAdicionais;
                // Text of 500 characters or more is cut to its first 500; for example, 620
                // characters become 500.
                if (infAd.Length > 499)
                    infAd = infAd.Substring(0, 500);
                // Empty text becomes null, so infAdProd is omitted rather than written empty.
                det.infAdProd = string.IsNullOrEmpty(infAd) ? null : infAd;

                //Tag Imposto
                det.imposto = CriarTag_TNFeInfNFeDetImposto(nfeItem);

                // The imposto group is built before the item is added, so an exception in any tax
                // group stops the whole array.
                listaDet.Add(det);
                item++;
            }

            // The list is copied to an array because the schema class expects TNFeInfNFeDet[].
            return listaDet.ToArray();
        }

        /// <summary>
        /// ICMS group of an item in the 3.10 layout: the 4.00 group (CST/CSOSN rules) in the 3.10 class.
        /// </summary>
        private object CriarTag_ICMS(Entidade.NFeItem nfeItem)
        {
            // The ICMS group is built by the 4.00 routine and then converted by
            // UtilNFe.Leiaute310.Converter into the 3.10 schema type.
            return UtilNFe.Leiaute310.Converter(CriarTag_ICMS_4_00(nfeItem, false));
        }

        private TNFeInfNFeDetImposto CriarTag_TNFeInfNFeDetImposto(Entidade.NFeItem nfeItem)
        {
            // Items takes, in this order, ICMS, then IPI, then ISSQN, each only when produced; PIS
            // and COFINS go in separate properties.
            TNFeInfNFeDetImposto imposto = new TNFeInfNFeDetImposto();

            //Lista imposto icms
            IList<object> lstImpICMS = new List<object>();

#pragma warning disable 0612
            //ICMS
            object objItemICMS = CriarTag_ICMS(nfeItem);
            // When the ICMS routine returns null, the item carries no ICMS group at all.
            if (objItemICMS != null)
            {
                TNFeInfNFeDetImpostoICMS icms = new TNFeInfNFeDetImpostoICMS();
                icms.Item = objItemICMS;
                lstImpICMS.Add(icms);
            }
#pragma warning restore 0612

            //IPI
            if (nfeItem.Prod_IpiCST != -1) //Ipi numérico
            {
                // A CST of -1 means no IPI, so the block is skipped; any other value adds an IPI
                // group.
                TIpi ipi = new TIpi();
                // An empty enquadramento code falls back to "999"; the other optional IPI fields
                // become null and are omitted.
                ipi.cEnq = String.IsNullOrEmpty(nfeItem.Prod_IpiCodEnquadra) ?
                           "999" : nfeItem.Prod_IpiCodEnquadra;
                ipi.clEnq = String.IsNullOrEmpty(nfeItem.Prod_IpiClasseEnquad) ?
                            null : nfeItem.Prod_IpiClasseEnquad;
                // A producer CNPJ is left-padded to 14 digits, as in the recipient CNPJ.
                ipi.CNPJProd = String.IsNullOrEmpty(nfeItem.Prod_IpiCNPJProdutor) ?
                               null : nfeItem.Prod_IpiCNPJProdutor.PadLeft(14, '0');
                ipi.cSelo = String.IsNullOrEmpty(nfeItem.Prod_IpiCodSelo) ?
                            null : nfeItem.Prod_IpiCodSelo;
                ipi.qSelo = String.IsNullOrEmpty(nfeItem.Prod_IpiQuatSelo) ?
                            null : nfeItem.Prod_IpiQuatSelo;
#pragma warning disable 0612
                //Faz a validação da Tag CST do IPI antigo, caso ela seja diferente do 
                //padrão neste caso existe a obrigatoriedade da Tag CST no Novo grupo 
                //de tributação do IPI Através da TagIPITrib ou TagIPIInt
                switch (nfeItem.Prod_IpiCST)
                {
                    // CSTs 0, 49, 50 and 99 take the taxed subgroup built by CriarTag_IPITrib.
                    case 0:
                    case 49:
                    case 50:
                    case 99:
                        ipi.Item = CriarTag_IPITrib(nfeItem);
                        break;

                    // CSTs 1 to 5 and 51 to 55 take the non-taxed subgroup built by
                    // CriarTag_IPIINT.
                    case 1:
                    case 2:
                    case 3:
                    case 4:
                    case 5:
                    case 51:
                    case 52:
                    case 53:
                    case 54:
                    case 55:
                        ipi.Item = CriarTag_IPIINT(nfeItem);
                        break;
                }
                // The IPI group is added whatever the switch chose.
                lstImpICMS.Add(ipi);
#pragma warning restore 0612
            }

            //Imposto sobre serviço
            if (nfeItem.Prod_Servico)
            {
                // ISSQN is filled only for items flagged as service.
                TNFeInfNFeDetImpostoISSQN issqn = new TNFeInfNFeDetImpostoISSQN();
                issqn.vBC = UtilNFe.ValidarCampo.ValidarCampoDecimal(
                                    nfeItem.Prod_Issqn_ValorBC, _decimal2casas, '.');
                issqn.vAliq = UtilNFe.ValidarCampo.ValidarCampoDecimal(
                                    nfeItem.Prod_Issqn_ValorAliquota, _decimal4casas, '.');
                issqn.vISSQN = UtilNFe.ValidarCampo.ValidarCampoDecimal(
                                    nfeItem.Prod_Issqn_Valor, _decimal2casas, '.');
                // The municipality code is written with ToString, without padding.
                issqn.cMunFG = nfeItem.Prod_Issqn_CodMunGerador.ToString();

                var cListServ = $"Item{nfeItem.Prod_Issqn_CodListServ}";
                // Each ISSQN code is checked with Enum.IsDefined before parsing, so an unknown
                // code raises an Exception with a readable message instead of the
                // ArgumentException from Enum.Parse.
                if (!Enum.IsDefined(typeof(TCListServ), cListServ))
                    throw new Exception("Item da Lista de Serviços inválida!");
                issqn.cListServ = (TCListServ)Enum.Parse(typeof(TCListServ), cListServ);

                // Retention is written only when positive; zero or negative leaves vISSRet null.
                if (nfeItem.Prod_Issqn_ValorRetencao > decimal.Zero)
                    issqn.vISSRet = UtilNFe.ValidarCampo.ValidarCampoDecimal(
                                        nfeItem.Prod_Issqn_ValorRetencao, _decimal2casas,
                                        '.');

                var indISS = $"Item{nfeItem.Prod_Issqn_IndISS}";
                if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoISSQNIndISS), indISS))
                    throw new Exception("Indicador de exigibilidade do ISS inválido!");

                issqn.indISS = (TNFeInfNFeDetImpostoISSQNIndISS)Enum.Parse(
                    typeof(TNFeInfNFeDetImpostoISSQNIndISS), indISS);

                var indIncentivo = $"Item{nfeItem.Prod_Issqn_IndIncentivo}";
                if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoISSQNIndIncentivo), indIncentivo))
                    throw new Exception("Indicador de incentivo fiscal inválido!");

                issqn.indIncentivo = (TNFeInfNFeDetImpostoISSQNIndIncentivo)Enum.Parse(
                    typeof(TNFeInfNFeDetImpostoISSQNIndIncentivo), indIncentivo);

                lstImpICMS.Add(issqn);
            }

            // Items is set here, before PIS and COFINS, because those two go in their own
            // properties and not in this array.
            imposto.Items = lstImpICMS.ToArray();

            //Tributação do PIS
            object newItem = null;
#pragma warning disable 0612
            // Maps the PIS CST to a subgroup: 1 and 2 use rates, 3 uses quantity, and 4 to 9 are
            // non-taxed. 49 to 56, 60 to 67, 70 to 75, 98 and 99 use "Outr".
            switch (nfeItem.Prod_PisCst)
            {
                case 1:
                case 2:
                    newItem = CriarTag_PISAliq(nfeItem);
                    break;

                case 3:
                    newItem = CriarTag_PISQtde(nfeItem);
                    break;

                case 4:
                case 5:
                case 6:
                case 7:
                case 8:
                case 9:
                    newItem = CriarTag_PISNt(nfeItem);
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
                    newItem = CriarTag_PISOutr(nfeItem);
                    break;

                default:
                    // Any other CST produces no PIS group.
                    newItem = null;
                    break;
            }
#pragma warning restore 0612
            if (newItem != null)
            {
                // The PIS wrapper is created only when a subgroup exists, so an unmapped CST
                // leaves imposto.PIS null.
                imposto.PIS = new TNFeInfNFeDetImpostoPIS();
                imposto.PIS.Item = newItem;
            }

            //Tributação do COFINS
            newItem = null;
#pragma warning disable 0612
            // The COFINS CST uses the same grouping as PIS, with the COFINS builders.
            switch (nfeItem.Prod_CofinsCst)
            {
                case 1:
                case 2:
                    newItem = CriarTag_COFINSAliq(nfeItem);
                    break;

                case 3:
                    newItem = CriarTag_COFINSQtde(nfeItem);
                    break;

                case 4:
                case 5:
                case 6:
                case 7:
                case 8:
                case 9:
                    newItem = CriarTag_COFINSNT(nfeItem);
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
                    newItem = CriarTag_COFINSOutr(nfeItem);
                    break;

                default:
                    // Any other CST produces no COFINS group.
                    newItem = null;
                    break;
            }
#pragma warning restore 0612
            if (newItem != null)
            {
                // As with PIS, the wrapper exists only when a subgroup was built.
                imposto.COFINS = new TNFeInfNFeDetImpostoCOFINS();
                imposto.COFINS.Item = newItem;
            }

            return imposto;
        }
    }
}
