/*
 * Builds the item list (det) of a version 4.00 NFC-e from an NFe entity, one TNFeInfNFeDet per
 * entry of ListaItens. CriarTag_TNFeInfNFeDet_4_00 fills each item's product data and then calls
 * CriarTag_TNFeInfNFeDetImposto_4_00 for its taxes. That method wraps the ICMS tag, adds IPI when
 * a CST is set and ISSQN for services, and then selects PIS and COFINS variants by their CST
 * codes. Codes and indicators become schema enum members by prefixing "Item" to the number and
 * calling Enum.Parse. Amounts are formatted through ValidarCampo.ValidarCampoDecimal with the
 * class's shared decimal formats and a '.' separator.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00;
using Jalritor.NF_e.UtilNFe;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.NF_e
{
    public partial class EnvioNFCe
    {
        private TNFeInfNFeDet[] CriarTag_TNFeInfNFeDet_4_00(Jalritor.NF_e.Entidade.NFe nfce, TAmb amb)
        {
            IList<TNFeInfNFeDet> itemListNfe = new List<TNFeInfNFeDet>();
            // Item numbers start at 1 and follow the order of ListaItens, so the first item gets
            // nItem "1". An empty list yields an empty array.
            int nItem = 1;
            foreach (NFeItem nfceItem in nfce.ListaItens)
            {
                TNFeInfNFeDet itemNfe = new TNFeInfNFeDet();
                itemNfe.nItem = nItem.ToString();

                //PRODUTO
                TNFeInfNFeDetProd prod = itemNfe.prod = new TNFeInfNFeDetProd();
                prod.cProd = nfceItem.Prod_Codigo;

                var strEanNfe = string.Empty;
                var strEanTributavelNfe = string.Empty;
                // With this flag set, both GTIN fields start as "SEM GTIN". A valid code found
                // below still replaces that value.
                if (this._enviarSemGtinEmProdutosSemCodigoBarras)
                {
                    strEanNfe = "SEM GTIN";
                    strEanTributavelNfe = "SEM GTIN";
                }

                // Codes whose length is not 8, 12, 13 or 14 are ignored and leave the starting
                // value in place. For example, a 10-digit EAN keeps "SEM GTIN" or the empty
                // string.
                if (!nfceItem.Prod_ProdutoSemGTIN)
                {
                    if (!string.IsNullOrEmpty(nfceItem.Prod_CodigoEAN))
                    {
                        switch (nfceItem.Prod_CodigoEAN.Length)
                        {
                            case 8:
                            case 12:
                            case 13:
                            case 14:
                                strEanNfe = nfceItem.Prod_CodigoEAN;
                                break;
                        }
                    }

                    if (!string.IsNullOrEmpty(nfceItem.Prod_CodEANTrib))
                    {
                        switch (nfceItem.Prod_CodEANTrib.Length)
                        {
                            case 8:
                            case 12:
                            case 13:
                            case 14:
                                strEanTributavelNfe = nfceItem.Prod_CodEANTrib;
                                break;
                        }
                    }

                    // A valid taxable GTIN fills an empty or "SEM GTIN" commercial GTIN. For
                    // example, EAN empty and EANTrib "78912345" gives both fields "78912345".
                    if (!string.IsNullOrEmpty(strEanTributavelNfe) && (string.IsNullOrEmpty(strEanNfe) || strEanNfe == "SEM GTIN"))
                    {
                        strEanNfe = strEanTributavelNfe;
                    }

                    // A real commercial GTIN with no real taxable GTIN stops the whole note with
                    // an exception. For example, EAN "7891234567895" with EANTrib empty throws,
                    // whether or not the SEM GTIN flag is set.
                    if ((string.IsNullOrEmpty(strEanTributavelNfe) || strEanTributavelNfe == "SEM GTIN") && (!string.IsNullOrEmpty(strEanNfe) && strEanNfe != "SEM GTIN"))
                    {
                        throw new Exception("Produto [" + nfceItem.Prod_Codigo + "] precisa ter o código de barras do item (EAN 13)");
                    }
                }
                else
                {
                    strEanNfe = "SEM GTIN";
                    strEanTributavelNfe = "SEM GTIN";
                }

                prod.cEAN = strEanNfe;
                prod.cEANTrib = strEanTributavelNfe;

                // cBarraTrib is copied only when cBarra is present, and it is then copied even if
                // it is empty.
                if (!string.IsNullOrEmpty(nfceItem.Prod_cBarra))
                {
                    prod.cBarra = nfceItem.Prod_cBarra;
                    prod.cBarraTrib = nfceItem.Prod_cBarraTrib;
                }

                prod.xProd = nfceItem.Prod_Descricao;
                // When amb is Item2, the real product description is replaced by the fixed
                // homologation notice text.
                if (amb == TAmb.Item2)
                    prod.xProd = "NOTA FISCAL EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";
                prod.NCM = nfceItem.Prod_NCM;

                if (!string.IsNullOrEmpty(nfceItem.Prod_CodigoExTIPI))
                    prod.EXTIPI = nfceItem.Prod_CodigoExTIPI;

                if (!string.IsNullOrEmpty(nfceItem.Prod_CEST)) prod.CEST = nfceItem.Prod_CEST;

                if (!string.IsNullOrEmpty(nfceItem.Prod_CodigoBeneficioFiscal))
                    prod.cBenef = nfceItem.Prod_CodigoBeneficioFiscal;

                // CFOP is turned into a string by interpolation of whatever value Prod_CFOP holds.
                var strCfop = $"{nfceItem.Prod_CFOP}";
                prod.CFOP = strCfop;

                prod.uCom = nfceItem.Prod_UnidadeComercial;
                // Quantities use the 4-place format, unit values the 8-place format, and totals
                // the 2-place format. The same formats are used again for the taxable quantity and
                // unit value below.
                prod.qCom = ValidarCampo.ValidarCampoDecimal(nfceItem.Prod_QuantidadeComercial, this._decimal4casas, '.');
                prod.vUnCom = ValidarCampo.ValidarCampoDecimal(nfceItem.Prod_ValorUnitario, this._decimal8casas, '.');
                prod.vProd = ValidarCampo.ValidarCampoDecimal(nfceItem.Prod_ValorTotalProdutos, this._decimal2casas, '.');

                // A null taxable unit becomes an empty string rather than null.
                prod.uTrib = string.IsNullOrEmpty(nfceItem.Prod_UnidadeTributavel) ? string.Empty : nfceItem.Prod_UnidadeTributavel;

                prod.qTrib = ValidarCampo.ValidarCampoDecimal(nfceItem.Prod_QuantidadeTributavel, this._decimal4casas, '.');
                prod.vUnTrib = ValidarCampo.ValidarCampoDecimal(nfceItem.Prod_ValorUnitarioTrib, this._decimal8casas, '.');

                // Freight is left null only when it is exactly zero, so a negative freight is
                // still formatted. Insurance, discount and other charges are set only when they
                // are greater than zero.
                prod.vFrete = nfceItem.Prod_ValorTotalFrete == 0 ? null : ValidarCampo.ValidarCampoDecimal(nfceItem.Prod_ValorTotalFrete, this._decimal2casas, '.');
                if (nfceItem.Prod_ValorTotalSeguro > 0) prod.vSeg = ValidarCampo.ValidarCampoDecimal(nfceItem.Prod_ValorTotalSeguro, this._decimal2casas, '.');
                if (nfceItem.Prod_ValorTotalDesconto > 0) prod.vDesc = ValidarCampo.ValidarCampoDecimal(nfceItem.Prod_ValorTotalDesconto, this._decimal2casas, '.');
                if (nfceItem.Prod_ValorOutro > 0) prod.vOutro = ValidarCampo.ValidarCampoDecimal(nfceItem.Prod_ValorOutro, this._decimal2casas, '.');

                var strItemTotalNfe = $"Item{nfceItem.Prod_IndicadorTotal}";
                // An indicator of 1 becomes "Item1". A value with no matching enum member makes
                // Enum.Parse throw.
                prod.indTot = (TNFeInfNFeDetProdIndTot)Enum.Parse(typeof(TNFeInfNFeDetProdIndTot), strItemTotalNfe);

                // The purchase order item number is only copied when an order number exists.
                if (!string.IsNullOrEmpty(nfceItem.Prod_NumeroPedidoCompra))
                {
                    prod.xPed = nfceItem.Prod_NumeroPedidoCompra;
                    prod.nItemPed = nfceItem.Prod_ItemPedidoCompra;
                }

                string infAdProd = (nfceItem.Prod_InfoAdicionais == null ? string.Empty : nfceItem.Prod_InfoAdicionais);
                // Text longer than 499 characters is cut to its first 500 characters. Text left
                // empty is set to null.
                if (infAdProd.Length > 499) infAdProd = infAdProd.Substring(0, 500);
                itemNfe.infAdProd = string.IsNullOrEmpty(infAdProd) ? null : infAdProd;

                // Taxes are built before rastro, medicine and fuel data. Those last three calls
                // work on prod directly.
                itemNfe.imposto = CriarTag_TNFeInfNFeDetImposto_4_00(nfceItem, nfce.Emit_OptanteROTST);

                //ROTINA PARA RASTREABILIDADE DO PRODUTO
                prod.rastro = CriarTag_TNFeInfNFeDetProdRastro_4_00(nfceItem);

                //DADOS DO MEDICAMENTO C. FARMACEUTICO
                CriarTag_TNFeInfNFeDetProdMed_4_00(prod, nfceItem);

                //INFORMAÇÕES ESPECÍFICAS DE COMBUSTÍVEIS
                CriarTag_TNFeInfNFeDetProdComb_4_00(prod, nfceItem);

                itemListNfe.Add(itemNfe);
                nItem++;
            }

            return itemListNfe.ToArray();
        }



        private TNFeInfNFeDetImposto CriarTag_TNFeInfNFeDetImposto_4_00(NFeItem nfeItem, bool optanteROTST)
        {
            TNFeInfNFeDetImposto imposto = new TNFeInfNFeDetImposto();
            // ICMS, IPI and ISSQN share the single Items array in the order they are added. PIS
            // and COFINS have their own properties.
            IList<object> itemImpostoList = new List<object>();

            object icms = CriarTag_ICMS_4_00(nfeItem, optanteROTST);
            // A null result from CriarTag_ICMS_4_00 means no ICMS wrapper is added for this item.
            if (icms != null)
            {
                TNFeInfNFeDetImpostoICMS icmsItem = new TNFeInfNFeDetImpostoICMS();
                icmsItem.Item = icms;
                itemImpostoList.Add(icmsItem);
            }

            // A CST of -1 means no IPI tag at all. A CST outside both case lists still adds the
            // IPI tag, but its Item stays null.
            if (nfeItem.Prod_IpiCST != -1) //Tem IPI
            {
                TIpi ipi = new TIpi();
                // An empty enquadramento code defaults to "999".
                ipi.cEnq = (string.IsNullOrEmpty(nfeItem.Prod_IpiCodEnquadra) ? "999" : nfeItem.Prod_IpiCodEnquadra);
                // The producer CNPJ is left-padded with zeros to 14 characters. For example, "123"
                // becomes "00000000000123".
                ipi.CNPJProd = string.IsNullOrEmpty(nfeItem.Prod_IpiCNPJProdutor) ? null : nfeItem.Prod_IpiCNPJProdutor.PadLeft(14, '0');
                ipi.cSelo = string.IsNullOrEmpty(nfeItem.Prod_IpiCodSelo) ? null : nfeItem.Prod_IpiCodSelo;
                ipi.qSelo = string.IsNullOrEmpty(nfeItem.Prod_IpiQuatSelo) ? null : nfeItem.Prod_IpiQuatSelo;

                switch (nfeItem.Prod_IpiCST)
                {
                    // These CSTs get the taxed IPI variant, and the CSTs in the next group get the
                    // non-taxed variant.
                    case 0:
                    case 49:
                    case 50:
                    case 99:
                        object itemIpi = CriarTag_IPITrib_4_00(nfeItem);
                        ipi.Item = itemIpi;
                        break;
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
                        object itemIpiInt = CriarTag_IPIINT_4_00(nfeItem);
                        ipi.Item = itemIpiInt;
                        break;
                }
                itemImpostoList.Add(ipi);
            }

            // The ISSQN tag is added only when the item is marked as a service.
            if (nfeItem.Prod_Servico) //Serviço
            {
                TNFeInfNFeDetImpostoISSQN issqn = new TNFeInfNFeDetImpostoISSQN();
                issqn.vBC = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Issqn_ValorBC, this._decimal2casas, '.');
                issqn.vAliq = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Issqn_ValorAliquota, this._decimal4casas, '.');
                issqn.vISSQN = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Issqn_Valor, this._decimal2casas, '.');
                issqn.cMunFG = nfeItem.Prod_Issqn_CodMunGerador.ToString();

                var strItemCListServ = $"Item{nfeItem.Prod_Issqn_CodListServ}";
                // Each ISSQN indicator is checked with Enum.IsDefined before Enum.Parse. An
                // unknown value therefore raises the specific Portuguese message instead of the
                // parse error.
                if (!Enum.IsDefined(typeof(TCListServ), strItemCListServ))
                    throw new Exception("Item da Lista de Serviços inválida!");
                issqn.cListServ = (TCListServ)Enum.Parse(typeof(TCListServ), strItemCListServ);
                // The retained ISS value is set only when it is greater than zero.
                if (nfeItem.Prod_Issqn_ValorRetencao > 0) issqn.vISSRet = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_Issqn_ValorRetencao, this._decimal2casas, '.');

                var strIndIss = $"Item{nfeItem.Prod_Issqn_IndISS}";
                if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoISSQNIndISS), strIndIss))
                    throw new Exception("Indicador de exigibilidade do ISS inválido!");
                issqn.indISS = (TNFeInfNFeDetImpostoISSQNIndISS)Enum.Parse(typeof(TNFeInfNFeDetImpostoISSQNIndISS), strIndIss);

                var strIncentivo = $"Item{nfeItem.Prod_Issqn_IndIncentivo}";
                if (!Enum.IsDefined(typeof(TNFeInfNFeDetImpostoISSQNIndIncentivo), strIncentivo))
                    throw new Exception("Indicador de incentivo fiscal inválido!");
                issqn.indIncentivo = (TNFeInfNFeDetImpostoISSQNIndIncentivo)Enum.Parse(typeof(TNFeInfNFeDetImpostoISSQNIndIncentivo), strIncentivo);


                itemImpostoList.Add(issqn);
            }

            // Items is assigned here, so any tag added to itemImpostoList after this line would
            // not appear in the output.
            imposto.Items = itemImpostoList.ToArray();

            object pis = null;
            // Any PIS CST not listed, such as 0 or 57, leaves pis null, and the item then carries
            // no PIS tag.
            switch (nfeItem.Prod_PisCst)
            {
                case 1:
                case 2:
                    pis = CriarTag_PISAliq_4_00(nfeItem); //PISAliq
                    break;
                case 3:
                    pis = CriarTag_PISQtde_4_00(nfeItem); //PISQtde
                    break;
                case 4:
                case 5:
                case 6:
                case 7:
                case 8:
                case 9:
                    pis = CriarTag_PISNt_4_00(nfeItem); //PISNt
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
                    pis = CriarTag_PISOutr_4_00(nfeItem); //PISOutr
                    break;
            }
            if (pis != null)
            {
                imposto.PIS = new TNFeInfNFeDetImpostoPIS();
                imposto.PIS.Item = pis;
            }

            object cofins = null;
            // COFINS follows the same CST grouping as PIS. An unlisted CST likewise produces no
            // COFINS tag.
            switch (nfeItem.Prod_CofinsCst)
            {
                case 1:
                case 2:
                    cofins = CriarTag_COFINSAliq_4_00(nfeItem); //COFINSAliq
                    break;
                case 3:
                    cofins = CriarTag_COFINSQtde_4_00(nfeItem); //COFINSQtde
                    break;
                case 4:
                case 5:
                case 6:
                case 7:
                case 8:
                case 9:
                    cofins = CriarTag_COFINSNT_4_00(nfeItem); //COFINSNt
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
                    cofins = CriarTag_COFINSOutr_4_00(nfeItem); //COFINSOutr
                    break;
            }
            if (cofins != null)
            {
                imposto.COFINS = new TNFeInfNFeDetImpostoCOFINS();
                imposto.COFINS.Item = cofins;
            }

            return imposto;
        }


        private object CriarTag_IPITrib_4_00(NFeItem nfeItem)
        {
            TIpiIPITrib tag = new TIpiIPITrib();

            // PadRight turns CST 0 into "00", giving "Item00". The other CSTs routed here, 49, 50
            // and 99, already have two digits and stay unchanged.
            var strIpiCst = $"Item{nfeItem.Prod_IpiCST.ToString().PadRight(2, '0')}";
            tag.CST = (TIpiIPITribCST)Enum.Parse(typeof(TIpiIPITribCST), strIpiCst);

            tag.vIPI = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiValor, this._decimal2casas, '.');

            // Items and ItemsElementName are parallel arrays: each value is tagged by the choice
            // entry at the same index. Both lists must be extended together and in the same order.
            IList<string> items = new List<string>();
            IList<ItemsChoiceType> itemsChoiceType = new List<ItemsChoiceType>();

            items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiValorBC, this._decimal2casas, '.'));
            itemsChoiceType.Add(ItemsChoiceType.vBC);

            // The IPI rate uses the 2-place format, the same as the base value.
            items.Add(ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_IpiAliquota, this._decimal2casas, '.'));
            itemsChoiceType.Add(ItemsChoiceType.pIPI);

            tag.Items = items.ToArray();
            tag.ItemsElementName = itemsChoiceType.ToArray();

            return tag;
        }


        private object CriarTag_IPIINT_4_00(NFeItem nfeItem)
        {
            TIpiIPINT tag = new TIpiIPINT();

            // Single-digit CSTs 1 to 5 become "Item01" to "Item05"; 51 to 55 keep their two
            // digits.
            var strIpiCst = $"Item{nfeItem.Prod_IpiCST.ToString().PadLeft(2, '0')}";
            // A CST with no matching TIpiIPINTCST member makes Enum.Parse throw.
            tag.CST = (TIpiIPINTCST)Enum.Parse(typeof(TIpiIPINTCST), strIpiCst);

            return tag;
        }
    }
}
