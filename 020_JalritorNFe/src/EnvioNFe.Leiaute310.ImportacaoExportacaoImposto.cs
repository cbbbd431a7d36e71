/*
 * Builds the import (DI and its additions), export and tax parts of one product item for the 3.10
 * layout schema classes, reading from NFeItem and NFe entities. The DI and export builders turn
 * lists on the item into arrays of schema objects, return null when a list is empty, and throw
 * plain exceptions when required import data is missing or a coded value has no enum member. The
 * tax builder puts the ICMS, IPI, ISSQN and II groups into one Items array in that order, fills
 * PIS and COFINS by CST, and adds the destination-UF ICMS group only when the note and item meet a
 * fixed set of conditions. Decimals go through ValidarCampo.ValidarCampoDecimal with the two- or
 * four-place format fields and '.' as separator, and numeric codes become enum values by prefixing
 * "Item".
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas.leiauteNFe_v3_10;
using Jalritor.NF_e.UtilNFe;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.NF_e
{
    public partial class EnvioNFe
    {
        #region TNFeInfNFeDetProdDI[]

        /// <summary>
        /// Returns one DI element per entry in ListaDadosImportacao, each with its additions built
        /// by CriarTag_TNFeInfNFeDetProdDIAdi; the first entry with a missing required field stops
        /// the whole build with an exception.
        /// </summary>
        private TNFeInfNFeDetProdDI[] CriarTag_TNFeInfNFeDetProdDI(NFeItem nfeItem)
        {
            // An item with no import entries yields null, not an empty array.
            if (nfeItem.ListaDadosImportacao.Count <= 0)
                return null;

            List<TNFeInfNFeDetProdDI> ltagDI = new List<TNFeInfNFeDetProdDI>();

            foreach (NFeItemImportacao itemImp in nfeItem.ListaDadosImportacao)
            {
                TNFeInfNFeDetProdDI tagDI = new TNFeInfNFeDetProdDI();

                // The checks run before any assignment, so a failing entry leaves no partly filled
                // DI in the list.
                if (String.IsNullOrEmpty(itemImp.CodExportador))
                    throw new Exception("Código do Exportador não informado");
                DateTime data;
                if (!DateTime.TryParse(itemImp.DataDesembaraco.ToString(), out data))
                    throw new Exception("Data Desambaraço não informada");
                if (String.IsNullOrEmpty(itemImp.UfDesembaraco))
                    throw new Exception("UF Desembaraço não informado");
                if (String.IsNullOrEmpty(itemImp.LocalDesembaraco))
                    throw new Exception("Local Desembaraço não informado");
                if (!DateTime.TryParse(itemImp.DataRegistro.ToString(), out data))
                    throw new Exception("Data Registro não informada");
                if (String.IsNullOrEmpty(itemImp.NumeroDocumento))
                    throw new Exception("Número DI não informado");

                tagDI.cExportador = itemImp.CodExportador;
                tagDI.CNPJ = itemImp.CNPJ;
                tagDI.dDesemb = itemImp.DataDesembaraco.ToString("yyyy-MM-dd");
                // The UF text is parsed exactly as stored, without upper-casing, so Enum.Parse
                // throws if it does not match a TUfEmi member name.
                tagDI.UFDesemb = (TUfEmi)Enum.Parse(typeof(TUfEmi), itemImp.UfDesembaraco);
                tagDI.xLocDesemb = itemImp.LocalDesembaraco;
                tagDI.dDI = itemImp.DataRegistro.ToString("yyyy-MM-dd");
                tagDI.nDI = itemImp.NumeroDocumento;

                // The numeric code becomes an enum member name, e.g. TipoIntermedio 2 gives
                // "Item2"; IsDefined is checked first so an unknown code raises the readable
                // message instead of Enum.Parse's own exception.
                string tpIntermedio = string.Format("Item{0}", itemImp.TipoIntermedio);
                if (!Enum.IsDefined(typeof(TNFeInfNFeDetProdDITpIntermedio), tpIntermedio))
                    throw new Exception("Forma de importação inválida!");

                tagDI.tpIntermedio = (TNFeInfNFeDetProdDITpIntermedio)Enum.Parse(typeof(TNFeInfNFeDetProdDITpIntermedio), tpIntermedio);
                
                string tpViaTransp = string.Format("Item{0}", itemImp.TipoViaTransporte);
                if (!Enum.IsDefined(typeof(TNFeInfNFeDetProdDITpViaTransp), tpViaTransp))
                    throw new Exception("Via de transporte da DI inválida!");

                tagDI.tpViaTransp = (TNFeInfNFeDetProdDITpViaTransp)Enum.Parse(typeof(TNFeInfNFeDetProdDITpViaTransp), tpViaTransp);

                // UFTerceiroSpecified pairs with UFTerceiro in the XmlSerializer "Specified"
                // pattern, so the element is written only when a third-party UF was given.
                if (!string.IsNullOrEmpty(itemImp.UFTerceiro))
                {
                    tagDI.UFTerceiroSpecified = true;
                    tagDI.UFTerceiro = (TUfEmi)Enum.Parse(typeof(TUfEmi), itemImp.UFTerceiro);
                }

                else
                    tagDI.UFTerceiroSpecified = false;

                // vAFRMM is filled only for transport code Item1; for every other code it is left
                // unset.
                if (tagDI.tpViaTransp == TNFeInfNFeDetProdDITpViaTransp.Item1)
                    tagDI.vAFRMM = ValidarCampo.ValidarCampoDecimal(itemImp.ValorAFRMM, _decimal2casas, '.');

                // Additions belong to this DI entry, so the additions of one DI never mix with
                // those of another.
                tagDI.adi = CriarTag_TNFeInfNFeDetProdDIAdi(itemImp);

                ltagDI.Add(tagDI);
            }

            return ltagDI.ToArray();

        }
        #region TNFeInfNFeDetProdDIAdi

        /// <summary>
        /// Turns each addition of one DI entry into an adi element; an empty ListaAdicao gives an
        /// empty array, not null.
        /// </summary>
        private TNFeInfNFeDetProdDIAdi[] CriarTag_TNFeInfNFeDetProdDIAdi(NFeItemImportacao itemImp)
        {
            List<TNFeInfNFeDetProdDIAdi> ltagAdi = new List<TNFeInfNFeDetProdDIAdi>();

            // nSeqAdic is a running count starting at 1 for each DI, independent of NumeroAdicao:
            // three additions get "1", "2" and "3" whatever their own numbers are.
            int seqAdic = 0;
            foreach (ImportacaoAdicao itemAdicao in itemImp.ListaAdicao)
            {
                seqAdic++;

                TNFeInfNFeDetProdDIAdi tagAdi = new TNFeInfNFeDetProdDIAdi();

                tagAdi.cFabricante = itemAdicao.CodFabricanteEstrangeiro;
                tagAdi.nAdicao = itemAdicao.NumeroAdicao.ToString();
                tagAdi.nDraw = itemAdicao.NumeroDrawn;
                tagAdi.nSeqAdic = seqAdic.ToString();
                // A zero or negative discount leaves vDescDI unset.
                if (itemAdicao.ValorDesconto > 0)
                    tagAdi.vDescDI = ValidarCampo.ValidarCampoDecimal(itemAdicao.ValorDesconto, _decimal2casas, '.');

                ltagAdi.Add(tagAdi);
            }

            return ltagAdi.ToArray();
        }

        #endregion

        #endregion
        #region TNFeInfNFeDetProdDetExport[]

        /// <summary>
        /// Returns one detExport element per entry in ListaDadosExportacao, or null when there are
        /// none.
        /// </summary>
        private TNFeInfNFeDetProdDetExport[] CriarTag_TNFeInfNFeDetProdDetExport(NFeItem nfeItem)
        {
            if (nfeItem.ListaDadosExportacao.Count <= 0)
                return null;

            List<TNFeInfNFeDetProdDetExport> ltagDetExp = new List<TNFeInfNFeDetProdDetExport>();

            foreach (NFeItemExportacao itemExp in nfeItem.ListaDadosExportacao)
            {
                TNFeInfNFeDetProdDetExport tagDetExp = new TNFeInfNFeDetProdDetExport();

                tagDetExp.nDraw = itemExp.NumeroDrawn;
                // exportInd is always created, so every export entry carries chNFe, nRE and
                // qExport even if those source values are empty.
                tagDetExp.exportInd = new TNFeInfNFeDetProdDetExportExportInd();
                tagDetExp.exportInd.chNFe = itemExp.ChaveAcesso;
                tagDetExp.exportInd.nRE = itemExp.NumeroRegistroExp;
                // The exported quantity uses the four-place format field, while money values in
                // this file use the two-place one.
                tagDetExp.exportInd.qExport = ValidarCampo.ValidarCampoDecimal(itemExp.QuantidadeExp, _decimal4casas, '.');

                ltagDetExp.Add(tagDetExp);
            }

            return ltagDetExp.ToArray();
        }

        #endregion
        #region TNFeInfNFeDetImposto

        /// <summary>
        /// ICMS group of an item in the 3.10 layout: the 4.00 group (CST/CSOSN rules) in the 3.10 class.
        /// </summary>
        private object CriarTag_ICMS(NFeItem nfeItem)
        {
            // The 4.00 builder is called with fixed arguments 0, string.Empty and false, and its
            // result is passed through Leiaute310.Converter; a null result makes the caller skip
            // the ICMS group.
            return Leiaute310.Converter(CriarTag_ICMS_4_00(nfeItem, 0, string.Empty, false));
        }

        /// <summary>
        /// Builds the whole tax element for one item: the Items array holds the optional ICMS, IPI,
        /// ISSQN and II groups, PIS and COFINS are always created, and ICMSUFDest is added only
        /// under the conditions tested near the end.
        /// </summary>
        private TNFeInfNFeDetImposto CriarTag_TNFeInfNFeDetImposto(NFeItem nfeItem, NFe entNfe)
        {
            TNFeInfNFeDetImposto tagImposto = new TNFeInfNFeDetImposto();

            // The order of the Add calls below fixes the order of the groups in Items.
            IList<object> itens = new List<object>();

            #region ICMS
            object tagICMS = CriarTag_ICMS(nfeItem);
            if (tagICMS != null)
            {
                TNFeInfNFeDetImpostoICMS icms = new TNFeInfNFeDetImpostoICMS();
                icms.Item = tagICMS;
                itens.Add(icms);
            }
            #endregion

            #region IPI

            // A CST of -1 means the item has no IPI group at all.
            if (nfeItem.Prod_IpiCST != -1)
            {
                TIpi tagIPI = new TIpi();
                // An empty enquadramento code is replaced by "999"; the other optional fields
                // become null instead of empty strings.
                tagIPI.cEnq = string.IsNullOrEmpty(nfeItem.Prod_IpiCodEnquadra) ? "999" : nfeItem.Prod_IpiCodEnquadra;
                tagIPI.clEnq = string.IsNullOrEmpty(nfeItem.Prod_IpiClasseEnquad) ? null : nfeItem.Prod_IpiClasseEnquad;
                // The producer CNPJ is left-padded to 14 characters, e.g. "12345" becomes
                // "00000000012345".
                tagIPI.CNPJProd = string.IsNullOrEmpty(nfeItem.Prod_IpiCNPJProdutor) ? null : nfeItem.Prod_IpiCNPJProdutor.PadLeft(14, '0');
                tagIPI.cSelo = string.IsNullOrEmpty(nfeItem.Prod_IpiCodSelo) ? null : nfeItem.Prod_IpiCodSelo;
                tagIPI.qSelo = string.IsNullOrEmpty(nfeItem.Prod_IpiQuatSelo) ? null : nfeItem.Prod_IpiQuatSelo;

                #region Tag IPI

                // CSTs 0, 49, 50 and 99 get the taxed group. CSTs 1 to 5 and 51 to 55 get the
                // non-taxed group. Any other value leaves Item null inside an IPI element that is
                // still added.
                switch (nfeItem.Prod_IpiCST)
                {
                    case 0:
                        tagIPI.Item = CriarTag_IPITrib(nfeItem);
                        break;
                    case 49:
                        tagIPI.Item = CriarTag_IPITrib(nfeItem);
                        break;
                    case 50:
                        tagIPI.Item = CriarTag_IPITrib(nfeItem);
                        break;
                    case 99:
                        tagIPI.Item = CriarTag_IPITrib(nfeItem);
                        break;
                    case 1:
                        tagIPI.Item = CriarTag_IPIINT(nfeItem);
                        break;
                    case 2:
                        tagIPI.Item = CriarTag_IPIINT(nfeItem);
                        break;
                    case 3:
                        tagIPI.Item = CriarTag_IPIINT(nfeItem);
                        break;
                    case 4:
                        tagIPI.Item = CriarTag_IPIINT(nfeItem);
                        break;
                    case 5:
                    case 51:
                        tagIPI.Item = CriarTag_IPIINT(nfeItem);
                        break;
                    case 52:
                        tagIPI.Item = CriarTag_IPIINT(nfeItem);
                        break;
                    case 53:
                        tagIPI.Item = CriarTag_IPIINT(nfeItem);
                        break;
                    case 54:
                        tagIPI.Item = CriarTag_IPIINT(nfeItem);
                        break;
                    case 55:
                        tagIPI.Item = CriarTag_IPIINT(nfeItem);
                        break;
                }
                #endregion

                itens.Add(tagIPI);

            }
            #endregion

            #region ISSQN
            // ISSQN is built only for service items, and the same flag keeps service items out of
            // ICMSUFDest below.
            if (nfeItem.Prod_Servico)
            {
                TNFeInfNFeDetImpostoISSQN tagISSQN = new TNFeInfNFeDetImpostoISSQN();
                tagISSQN.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Issqn_ValorBC, _decimal2casas, '.');
                tagISSQN.vAliq = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Issqn_ValorAliquota, _decimal4casas, '.');
                tagISSQN.vISSQN = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Issqn_Valor, _decimal2casas, '.');
                tagISSQN.cMunFG = nfeItem.Prod_Issqn_CodMunGerador.ToString();
                // Service-list and indicator codes follow the same "Item" prefix plus IsDefined
                // check as the DI codes; an unknown value throws before the group is added.
                string cListServ = string.Format("Item{0}", nfeItem.Prod_Issqn_CodListServ);
                if (!Enum.IsDefined(typeof(TCListServ), cListServ))
                    throw new Exception("Item da Lista de Serviços inválida!");
                tagISSQN.cListServ = (TCListServ)Enum.Parse(typeof(TCListServ), cListServ);
                // The withheld amount is written only when positive.
                if (nfeItem.Prod_Issqn_ValorRetencao > 0)
                    tagISSQN.vISSRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Issqn_ValorRetencao, _decimal2casas, '.');
                string indISS = string.Format("Item{0}", nfeItem.Prod_Issqn_IndISS);
                if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoISSQNIndISS), indISS))
                    throw new Exception("Indicador de exigibilidade do ISS inválido!");
                tagISSQN.indISS = (TNFeInfNFeDetImpostoISSQNIndISS)Enum.Parse(typeof(TNFeInfNFeDetImpostoISSQNIndISS), indISS);

                string indIncentivo = string.Format("Item{0}", nfeItem.Prod_Issqn_IndIncentivo);
                if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoISSQNIndIncentivo), indIncentivo))
                    throw new Exception("Indicador de incentivo fiscal inválido!");
                tagISSQN.indIncentivo = (TNFeInfNFeDetImpostoISSQNIndIncentivo)Enum.Parse(typeof(TNFeInfNFeDetImpostoISSQNIndIncentivo), indIncentivo);
                itens.Add(tagISSQN);
            }
            #endregion

            #region II
            // The II group is added whenever the item has import entries, the same test that makes
            // CriarTag_TNFeInfNFeDetProdDI return a non-null array.
            if (nfeItem.ListaDadosImportacao.Count > 0)
            {
                TNFeInfNFeDetImpostoII referenciaII = new TNFeInfNFeDetImpostoII();

                referenciaII.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IiValorBC, _decimal2casas, '.');
                referenciaII.vDespAdu = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IiValorDespAdu, _decimal2casas, '.');
                referenciaII.vII = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IiValor, _decimal2casas, '.');
                referenciaII.vIOF = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IiValorOperFinanc, _decimal2casas, '.');

                itens.Add(referenciaII);
            }
            #endregion

            // Items is set before PIS and COFINS because those two live in their own properties,
            // not in this array.
            tagImposto.Items = itens.ToArray();

            #region PIS
            // PIS is always present; a CST outside the cases below leaves it with a null Item.
            tagImposto.PIS = new TNFeInfNFeDetImpostoPIS();

            // CST 1 and 2 give the rate group, 3 the quantity group, 4 to 9 the non-taxed group,
            // and 49 to 56, 60 to 67, 70 to 75, 98 and 99 the "other" group.
            switch (nfeItem.Prod_PisCst)
            {
                case 1:
                    tagImposto.PIS.Item = CriarTag_PISAliq(nfeItem);
                    break;
                case 2:
                    tagImposto.PIS.Item = CriarTag_PISAliq(nfeItem);
                    break;
                case 3:
                    tagImposto.PIS.Item = CriarTag_PISQtde(nfeItem);
                    break;
                case 4:
                case 5:
                case 6:
                case 7:
                case 8:
                case 9:
                    tagImposto.PIS.Item = CriarTag_PISNt(nfeItem);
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
                case 99:
                case 98:
                    tagImposto.PIS.Item = CriarTag_PISOutr(nfeItem);
                    break;
                default:
                    tagImposto.PIS.Item = null;
                    break;
            }

            #endregion
            #region COFINS
            // COFINS uses the same CST-to-group mapping as PIS, again with a null Item for any
            // other code.
            tagImposto.COFINS = new TNFeInfNFeDetImpostoCOFINS();

            switch (nfeItem.Prod_CofinsCst)
            {
                case 1:
                    tagImposto.COFINS.Item = CriarTag_COFINSAliq(nfeItem);
                    break;
                case 2:
                    tagImposto.COFINS.Item = CriarTag_COFINSAliq(nfeItem);
                    break;
                case 3:
                    tagImposto.COFINS.Item = CriarTag_COFINSQtde(nfeItem);
                    break;
                case 4:
                case 5:
                case 6:
                case 7:
                case 8:
                case 9:
                    tagImposto.COFINS.Item = CriarTag_COFINSNT(nfeItem);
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
                case 99:
                case 98:
                    tagImposto.COFINS.Item = CriarTag_COFINSOutr(nfeItem);
                    break;
                default:
                    tagImposto.COFINS.Item = null;
                    break;
            }
            #endregion
            #region ICMSUFDest

            // All five conditions must hold: Ide_Final equal to 1, emitter and destination UFs
            // different, Dest_IndicadorIE equal to 9, destination UF not "EX", and a non-service
            // item.
            if (entNfe.Ide_Final == 1 && entNfe.Emit_SiglaUF != entNfe.Dest_SiglaUF &&
                entNfe.Dest_IndicadorIE == 9 && entNfe.Dest_SiglaUF != "EX" &&
                nfeItem.Prod_Servico == false)
            {
                tagImposto.ICMSUFDest = new TNFeInfNFeDetImpostoICMSUFDest();
                tagImposto.ICMSUFDest.vBCUFDest = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorBC_UFDestino, _decimal2casas, '.');
                tagImposto.ICMSUFDest.pFCPUFDest = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercFCP_UFDestino, _decimal4casas, '.');
                tagImposto.ICMSUFDest.pICMSUFDest = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquotaInterna_UFDestino, _decimal4casas, '.');

                // The interstate rate is taken from the item when it lies in the range (0, 12];
                // otherwise it is derived from origin and UFs below.
                string pICMSInter = "";
                if (nfeItem.Prod_IcmsAliquotaInterestadual_UFDestino > 0 && nfeItem.Prod_IcmsAliquotaInterestadual_UFDestino <= 12)
                {
                    // The formatted rate has its dots removed to form the member name; if the
                    // format gives "7.00", the name is "Item700". A rate with no matching member,
                    // such as 5, makes Enum.Parse throw further down.
                    pICMSInter = string.Format("Item{0}",ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsAliquotaInterestadual_UFDestino, _decimal2casas, '.').Replace(".", ""));
                }
                else
                {
                    // Origin codes 1, 2, 3 and 8 always give "Item400", whatever the UFs.
                    if (nfeItem.Prod_IcmsOrig == 1 || nfeItem.Prod_IcmsOrig == 2 || nfeItem.Prod_IcmsOrig == 3 || nfeItem.Prod_IcmsOrig == 8)
                    {
                        pICMSInter = "Item400";
                    }
                    else
                    {
                        // Both UFs are upper-cased before parsing, and the destination uses TUf
                        // while the emitter uses TUfEmi; either parse throws on an unknown code.
                        TUfEmi ufEmit = (TUfEmi)Enum.Parse(typeof(TUfEmi), entNfe.Emit_SiglaUF.ToUpper());
                        TUf ufDest = (TUf)Enum.Parse(typeof(TUf), entNfe.Dest_SiglaUF.ToUpper());

                        // "Item700" applies only when the emitter is in RS, SC, PR, SP, MG or RJ
                        // and the destination is outside that set: SP to BA gives Item700, while
                        // SP to RJ or BA to SP gives Item1200.
                        if ((ufEmit == TUfEmi.RS
                            || ufEmit == TUfEmi.SC
                            || ufEmit == TUfEmi.PR
                            || ufEmit == TUfEmi.SP
                            || ufEmit == TUfEmi.MG
                            || ufEmit == TUfEmi.RJ) &&
                            !(ufDest == TUf.RS
                            || ufDest == TUf.SC
                            || ufDest == TUf.PR
                            || ufDest == TUf.SP
                            || ufDest == TUf.MG
                            || ufDest == TUf.RJ))
                        {
                            pICMSInter = "Item700";
                        }
                        else
                        {
                            pICMSInter = "Item1200";
                        }
                    }
                }

                // No IsDefined check guards this parse, so an unmatched name from the item rate
                // throws ArgumentException here.
                tagImposto.ICMSUFDest.pICMSInter = (TNFeInfNFeDetImpostoICMSUFDestPICMSInter)Enum.Parse(typeof(TNFeInfNFeDetImpostoICMSUFDestPICMSInter), pICMSInter);
                // The remaining values are copied from the item as given, with no calculation in
                // this method.
                tagImposto.ICMSUFDest.pICMSInterPart = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsPercProvisorio_UFDestino, _decimal4casas, '.');
                tagImposto.ICMSUFDest.vFCPUFDest = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValorFCP_UFDestino, _decimal2casas, '.');
                tagImposto.ICMSUFDest.vICMSUFDest = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor_UFDestino, _decimal2casas, '.');
                tagImposto.ICMSUFDest.vICMSUFRemet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IcmsValor_UFRementete, _decimal2casas, '.');
            }
            #endregion

            return tagImposto;
        }
        #endregion
    }
}
