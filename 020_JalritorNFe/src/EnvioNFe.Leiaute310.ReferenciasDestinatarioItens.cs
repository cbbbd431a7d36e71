/*
 * Turns an NFe entity into the layout 3.10 schema objects for several sections of the invoice: the
 * referenced documents, the recipient, the pickup and delivery places, the parties allowed to
 * fetch the XML, and the item detail lines. Each CriarTag_ method reads fields of the entity and
 * returns a filled schema object or array, or null where the section is left out, for the rest of
 * the class to attach to the document. Enumerated schema values are reached by building a member
 * name, "Item" plus the stored code, and parsing it, so an unknown code throws. The item builder
 * calls per-item helpers, and the medicine and fuel helpers both append into the same prod.Items
 * array. Decimal fields are formatted through ValidarCampo with the class's shared precision
 * fields.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;


using Jalritor.Util;

using Jalritor.NF_e;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas.leiauteNFe_v3_10;
using Jalritor.NF_e.UtilNFe;

namespace Jalritor.NF_e
{
    public partial class EnvioNFe
    {

        /// <summary>
        /// Returns null rather than an empty array when there are no references, so the reference
        /// group is absent. Otherwise it returns one entry per reference, in list order. Each entry
        /// pairs ItemElementName with Item so the element name matches the kind of value stored.
        /// </summary>
        private Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFref[] CriarTag_TNFeInfNFeRef(NFe entNfe)
        {
            if (entNfe.ListaReferenciada.Count > 0)
            {
                List<Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFref> lista = new List<TNFeInfNFeIdeNFref>();
                foreach (var referencida in entNfe.ListaReferenciada)
                {
                    Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFref tagRefNFe = new Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFref();
                    // The reference type picks the choice element. A type matched by no case still
                    // adds an entry whose ItemElementName and Item stay at their defaults.
                    switch (referencida.TReferenciada)
                    {
                        case NFeReferenciada.TipoReferenciada.NF:
                            tagRefNFe.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType1.refNF;
                            tagRefNFe.Item = CriarTag_TNFeInfNFeIdeNFrefRefNF(referencida);
                            break;
                        case NFeReferenciada.TipoReferenciada.ECF:
                            tagRefNFe.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType1.refECF;
                            tagRefNFe.Item = CriarTag_TNFeInfNFeIdeNFrefRefECF(referencida);
                            break;
                        case NFeReferenciada.TipoReferenciada.CTe:
                            tagRefNFe.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType1.refCTe;
                            // CT-e and NF-e references carry only the access key string, so no
                            // nested object is built for them.
                            tagRefNFe.Item = referencida.Ref_CTe_ChaveAcesso;
                            break;
                        case NFeReferenciada.TipoReferenciada.NFP:
                            tagRefNFe.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType1.refNFP;
                            // This helper returns null when the producer note has neither CNPJ nor
                            // CPF, and Item is then left null.
                            tagRefNFe.Item = CriarTag_TNFeInfNFeIdeNFrefRefNFP(referencida);
                            break;
                        case NFeReferenciada.TipoReferenciada.NFe:
                            tagRefNFe.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType1.refNFe;
                            tagRefNFe.Item = referencida.Ref_NFe_ChaveAcesso;
                            break;
                    }
                    lista.Add(tagRefNFe);
                }

                return lista.ToArray();
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Builds the producer note reference. Code fields become enum members by name: a
        /// Ref_NFP_CodUF of 35 gives the string Item35, which Enum.Parse must find in TCodUfIBGE or
        /// it throws ArgumentException.
        /// </summary>
        private Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefNFP CriarTag_TNFeInfNFeIdeNFrefRefNFP(NFeReferenciada referencida)
        {
            Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefNFP tagRefNFe = new Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefNFP();

            tagRefNFe.AAMM = referencida.Ref_NFP_AnoMes;
            string strUF = string.Format("Item{0}", referencida.Ref_NFP_CodUF);
            tagRefNFe.cUF = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TCodUfIBGE)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TCodUfIBGE), strUF);
            tagRefNFe.IE = referencida.Ref_NFP_IE;

            string strMod = string.Format("Item{0}", referencida.Ref_NFP_Modelo);
            tagRefNFe.mod = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefNFPMod)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefNFPMod), strMod);
            tagRefNFe.nNF = referencida.Ref_NFP_NumeroNF;
            tagRefNFe.serie = referencida.Ref_NFP_Serie;

            // An empty string counts as zero. Convert.ToDecimal returns 0 for a null string and
            // throws FormatException for non-numeric text, such as a number containing
            // punctuation.
            decimal nCPF = referencida.Ref_NFP_CPF == "" ? 0 : Convert.ToDecimal(referencida.Ref_NFP_CPF);
            decimal nCNPJ = referencida.Ref_NFP_CNPJ == "" ? 0 : Convert.ToDecimal(referencida.Ref_NFP_CNPJ);

            // Without any document number the whole reference is dropped by returning null. When
            // both numbers are present the CNPJ wins.
            if (nCNPJ == 0 && nCPF == 0) return null;
            if (nCNPJ > 0)
            {
                tagRefNFe.ItemElementName = Jalritor.NF_e.Schemas.leiauteNFe_v3_10.ItemChoiceType.CNPJ;
                // Pads to the 14 digits of a CNPJ, so "123" becomes "00000000000123". The CPF
                // below is padded to 11 digits the same way.
                tagRefNFe.Item = referencida.Ref_NFP_CNPJ.ToString().PadLeft(14, '0');
            }
            else if (nCPF > 0)
            {
                tagRefNFe.ItemElementName = Jalritor.NF_e.Schemas.leiauteNFe_v3_10.ItemChoiceType.CPF;
                tagRefNFe.Item = referencida.Ref_NFP_CPF.PadLeft(11, '0');
            }

            return tagRefNFe;
        }

        /// <summary>
        /// Builds the fiscal coupon reference. The model code goes through the Item-prefixed name
        /// lookup, and the COO and ECF numbers are copied unchanged.
        /// </summary>
        private Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefECF CriarTag_TNFeInfNFeIdeNFrefRefECF(NFeReferenciada referencida)
        {
            Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefECF tagRefNFe = new Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefECF();
           
            string strMod = string.Format("Item{0}", referencida.Ref_ECF_Modelo);
            tagRefNFe.mod = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefECFMod)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefECFMod), strMod);
            tagRefNFe.nCOO = referencida.Ref_ECF_NumeroCOO;
            tagRefNFe.nECF = referencida.Ref_ECF_NumeroECF;

            return tagRefNFe;
        }

        /// <summary>
        /// Builds the paper note reference. Unlike the producer note, the model is fixed to Item01,
        /// and the CNPJ is copied as stored, with no padding and no zero check.
        /// </summary>
        private Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefNF CriarTag_TNFeInfNFeIdeNFrefRefNF(NFeReferenciada referencida)
        {
            Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefNF tagRefNFe = new Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefNF();

            tagRefNFe.AAMM = referencida.Ref_NF_AnoMes;
            tagRefNFe.CNPJ = referencida.Ref_NF_CNPJ;
            string strUF = string.Format("Item{0}", referencida.Ref_NF_CodUF);
            tagRefNFe.cUF = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TCodUfIBGE)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TCodUfIBGE), strUF);
            tagRefNFe.mod = Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeNFrefRefNFMod.Item01;
            tagRefNFe.nNF = referencida.Ref_NF_NumeroNF;
            tagRefNFe.serie = referencida.Ref_NF_Serie;

            return tagRefNFe;
        }

        /// <summary>
        /// Builds the recipient group. The identifier follows a priority: a positive CNPJ first,
        /// then a positive CPF, and otherwise the foreign id, which is used even when it is empty.
        /// </summary>
        private Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDest CriarTag_TNFeInfNFeDest(NFe entNfe, Schemas.leiauteNFe_v3_10.TAmb amb)
        {
            decimal nCPF = entNfe.Dest_CPF == "" ? 0 : Convert.ToDecimal(entNfe.Dest_CPF);
            decimal nCNPJ = entNfe.Dest_CNPJ ==""? 0 : Convert.ToDecimal(entNfe.Dest_CNPJ);
            
            Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDest TagDest = new Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDest();
            if (nCNPJ > 0)
            {
                TagDest.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType3.CNPJ;
                TagDest.Item = entNfe.Dest_CNPJ.PadLeft(14, '0');
            }
            else if (nCPF > 0)
            {
                TagDest.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType3.CPF;
                TagDest.Item = entNfe.Dest_CPF.PadLeft(11, '0');
            }
            else
            {
                TagDest.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType3.idEstrangeiro;
                TagDest.Item = entNfe.Dest_IdEstrangeiro;
            }
            
            TagDest.xNome = entNfe.Dest_NomeRazaoSocial;

            // In the homologation environment, TAmb.Item2, the stored name is replaced by the
            // fixed notice text.
            if (amb == Schemas.leiauteNFe_v3_10.TAmb.Item2)
                TagDest.xNome = "NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";

            // Writes back into the entity: an indicator of 0 is stored as 1 before parsing, so
            // callers see the changed value after this call.
            entNfe.Dest_IndicadorIE = entNfe.Dest_IndicadorIE == 0 ? 1 : entNfe.Dest_IndicadorIE;
            string strIndIEDest = string.Format("Item{0}", entNfe.Dest_IndicadorIE);
            TagDest.indIEDest = (Schemas.leiauteNFe_v3_10.TNFeInfNFeDestIndIEDest)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFeDestIndIEDest), strIndIEDest);

            // The state registration is written only for indicators 1 and 9, and only when it is
            // non-empty. Any other indicator leaves IE unset even if the entity has one.
            if (TagDest.indIEDest == Schemas.leiauteNFe_v3_10.TNFeInfNFeDestIndIEDest.Item1 ||
                TagDest.indIEDest == Schemas.leiauteNFe_v3_10.TNFeInfNFeDestIndIEDest.Item9)
            {
                if (!String.IsNullOrEmpty(entNfe.Dest_InscricaoEstadual))
                    TagDest.IE = entNfe.Dest_InscricaoEstadual;
            }

            TagDest.IM = String.IsNullOrEmpty(entNfe.Dest_InscricaoMunicipal) ? null : entNfe.Dest_InscricaoMunicipal;

            // The address object is assigned to the tag and also kept in a local, so the following
            // lines fill it in place.
            Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TEndereco end = TagDest.enderDest = new Schemas.leiauteNFe_v3_10.TEndereco();
            end.xLgr = entNfe.Dest_Logradouro;
            // An empty street number is sent as "0".
            end.nro = String.IsNullOrEmpty(entNfe.Dest_Numero) ? "0" : entNfe.Dest_Numero;
            end.xBairro = entNfe.Dest_Bairro;
            if (!String.IsNullOrEmpty(entNfe.Dest_Complemento)) end.xCpl = entNfe.Dest_Complemento;
            end.cMun = entNfe.Dest_CodMunicipio.ToString();
            end.xMun = entNfe.Dest_NomeMunicipio;
            // The abbreviation is upper-cased before the case-sensitive Enum.Parse, so lower-case
            // input still matches. A null abbreviation throws here.
            Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TUf est = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TUf)
                Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TUf), entNfe.Dest_SiglaUF.ToUpper());
            end.UF = est;
            // The postal code is left-padded with zeros to 8 digits.
            end.CEP = entNfe.Dest_CEP.ToString().PadLeft(8, '0');

            // cPaisSpecified is set so the serializer writes cPais at all.
            end.cPaisSpecified = true;
            string strPais = string.Format("Item{0}", entNfe.Dest_CodPais);
            // Checked with Enum.IsDefined first, so an unknown country code raises this message
            // instead of the generic parse exception.
            if (!Enum.IsDefined(typeof(Schemas.leiauteNFe_v3_10.Tpais), strPais))
                throw new Exception("Código do IBGE no cadastro da cidade do destinatário inválido!");

            end.cPais = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.Tpais)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.Tpais), strPais);

            end.xPais = entNfe.Dest_NomePais;
            // The phone is the area code followed by the number with no separator, and only when a
            // number is stored. DDD 11 and number 98765432 give "1198765432".
            if (!String.IsNullOrEmpty(entNfe.Dest_Telefone)) end.fone = entNfe.Dest_DDD.ToString() + entNfe.Dest_Telefone.ToString();
            return TagDest;
        }

        /// <summary>
        /// Builds the pickup place from a CNPJ only. An empty or zero CNPJ returns null and the
        /// group is left out. The CNPJ is written as stored, without padding.
        /// </summary>
        private Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TLocal CriarTag_TLocal_Retirada(NFe entNfe)
        {
            decimal nCNPJ = entNfe.Ret_CNPJ != "" ? Convert.ToDecimal(entNfe.Ret_CNPJ) : 0;
            if (nCNPJ == 0) return null;

            Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TLocal Ret = new Schemas.leiauteNFe_v3_10.TLocal();


            Ret.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType4.CNPJ;
            Ret.Item = entNfe.Ret_CNPJ;

            Ret.cMun = entNfe.Ret_CodMunicipio.ToString();
            Ret.nro = entNfe.Ret_Numero;
            Ret.UF = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TUf)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TUf), entNfe.Ret_SiglaUF.ToUpper());
            Ret.xBairro = entNfe.Ret_Bairro;
            if (!string.IsNullOrEmpty(entNfe.Ret_Complemento)) Ret.xCpl = entNfe.Ret_Complemento;
            // Only the digits of the phone are kept, through SomenteNumeros.
            if (!string.IsNullOrWhiteSpace(entNfe.Ret_Telefone)) Ret.fone = ConversorHelper.SomenteNumeros(entNfe.Ret_Telefone);
            Ret.xLgr = entNfe.Ret_Logradouro;
            Ret.xMun = entNfe.Ret_NomeMunicipio;

            return Ret;
        }

        /// <summary>
        /// Builds the delivery place with the same CNPJ-before-CPF choice as the recipient, and
        /// returns null when neither is positive. The complement is copied even when empty, and the
        /// phone keeps only its digits.
        /// </summary>
        private Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TLocal CriarTag_TLocal_Entrega(NFe entNfe)
        {
            decimal nCPF = entNfe.Ent_CPF == "" ? 0 : Convert.ToDecimal(entNfe.Ent_CPF);
            decimal nCNPJ = entNfe.Ent_CNPJ == "" ? 0 : Convert.ToDecimal(entNfe.Ent_CNPJ);

            if (nCNPJ == 0 && nCPF == 0) return null;

            Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TLocal local = new Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TLocal();

            if (nCNPJ > 0)
            {
                local.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType4.CNPJ;
                local.Item = entNfe.Ent_CNPJ.PadLeft(14,'0');
            }
            else if (nCPF > 0)
            {
                local.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType4.CPF;
                local.Item = entNfe.Ent_CPF.PadLeft(11,'0');
            }
            local.cMun = entNfe.Ent_CodMunicipio.ToString();
            local.nro = entNfe.Ent_Numero;
            local.UF = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TUf)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TUf), entNfe.Ent_SiglaUF.ToUpper());
            if (!string.IsNullOrWhiteSpace(entNfe.Ent_Telefone)) local.fone = ConversorHelper.SomenteNumeros(entNfe.Ent_Telefone);
            local.xBairro = entNfe.Ent_Bairro;
            local.xCpl = entNfe.Ent_Complemento;
            local.xLgr = entNfe.Ent_Logradouro;
            local.xMun = entNfe.Ent_NomeMunicipio;
            
            return local;
        }

        /// <summary>
        /// Always returns an array, which is empty when nothing qualifies. A document of 11
        /// characters is taken as a CPF and one of 14 as a CNPJ. Empty values and any other length
        /// are skipped without error.
        /// </summary>
        private Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeAutXML[] CriarTag_TNFeInfNFeAutXML(NFe entNfe)
        {
            IList<Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeAutXML> lista = new List<Schemas.leiauteNFe_v3_10.TNFeInfNFeAutXML>();
            if (entNfe.ListaAutorizacaoXML.Count > 0)
            {
                foreach (NFeAutorizacaoXML xml in entNfe.ListaAutorizacaoXML)
                {
                    if (!String.IsNullOrEmpty(xml.CPF_CNPJ))
                    {
                        if (xml.CPF_CNPJ.Length == 11)
                        {
                            Schemas.leiauteNFe_v3_10.TNFeInfNFeAutXML source1 = new Schemas.leiauteNFe_v3_10.TNFeInfNFeAutXML();
                            // The padding cannot change the value here, since the length already
                            // equals the pad width.
                            source1.Item = xml.CPF_CNPJ.PadLeft(11, '0');
                            source1.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType5.CPF;
                            lista.Add(source1);
                            // continue skips the length-14 test for a value already taken as a
                            // CPF.
                            continue;
                        }
                        if (xml.CPF_CNPJ.Length == 14)
                        {
                            Schemas.leiauteNFe_v3_10.TNFeInfNFeAutXML source2 = new Schemas.leiauteNFe_v3_10.TNFeInfNFeAutXML();
                            source2.Item = xml.CPF_CNPJ.PadLeft(14, '0');
                            source2.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType5.CNPJ;
                            lista.Add(source2);
                        }
                    }
                }
            }
            return lista.ToArray();
        }

        /// <summary>
        /// Builds one detail entry per item in list order, numbering nItem from 1 as a string. Each
        /// item's product, taxes, medicines and fuels are filled here or by helpers. Any exception
        /// from validation stops the whole build.
        /// </summary>
        private Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDet[] CriarTag_TNFeInfNFeDet(NFe entNfe)
        {
            IList<Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDet> lista = new List<Schemas.leiauteNFe_v3_10.TNFeInfNFeDet>();
            if (entNfe.ListaItens.Count > 0)
            {
                int nProd = 1;

                foreach (NFeItem nfeItem in entNfe.ListaItens)
                {
                    Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDet prodDet = new Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDet();

                    prodDet.nItem = nProd.ToString();
                    Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDetProd prod = prodDet.prod = new Schemas.leiauteNFe_v3_10.TNFeInfNFeDetProd();
                    prod.cProd = nfeItem.Prod_Codigo;

                    // The barcode is kept only if its length is 8, 12, 13 or 14 and
                    // CodigoBarrasHelper.Validar accepts it. Any other value becomes an empty
                    // string instead of being rejected.
                    string cEAN = string.Empty;
                    if (!String.IsNullOrEmpty(nfeItem.Prod_CodigoEAN))
                    {
                        switch (nfeItem.Prod_CodigoEAN.Length)
                        {
                            case 8:
                            case 12:
                            case 13:
                            case 14:
                                bool codigoBarrasOk = CodigoBarrasHelper.Validar(nfeItem.Prod_CodigoEAN);
                                if (codigoBarrasOk)
                                {
                                    cEAN = nfeItem.Prod_CodigoEAN;
                                }
                                break;
                        }
                    }
                    prod.cEAN = cEAN;

                    // The taxable-unit barcode is not validated, and null becomes an empty string.
                    prod.cEANTrib = String.IsNullOrEmpty(nfeItem.Prod_CodEANTrib) ? string.Empty : nfeItem.Prod_CodEANTrib;
                    prod.xProd = nfeItem.Prod_Descricao;
                    prod.NCM = nfeItem.Prod_NCM;
                    if (!String.IsNullOrEmpty(nfeItem.Prod_CodigoExTIPI))
                        prod.EXTIPI = nfeItem.Prod_CodigoExTIPI;

                    if (!String.IsNullOrEmpty(nfeItem.Prod_CEST))
                    {
                        // A CEST of any length other than 7 aborts with the product code in the
                        // message. An empty CEST leaves the field unset.
                        if(nfeItem.Prod_CEST.Length != 7) throw new Exception("O CEST informado no produto [" + nfeItem.Prod_Codigo + "] é inválido. Ele deve possuir 7 caracteres!");
                        prod.CEST = nfeItem.Prod_CEST;
                    }
                    string strCFOP = string.Format("Item{0}", nfeItem.Prod_CFOP);
                    // Checked before parsing, so an unknown CFOP gives this message instead of the
                    // parse exception.
                    if (!Enum.IsDefined(typeof(Schemas.leiauteNFe_v3_10.TCfop), strCFOP))
                        throw new Exception("CFOP inválido!");

                    prod.CFOP = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TCfop)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TCfop), strCFOP);

                    prod.uCom = nfeItem.Prod_UnidadeComercial;
                    // Quantities use the 4-place format, unit prices the 8-place format and totals
                    // the 2-place format, all with '.' as the decimal separator.
                    prod.qCom = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_QuantidadeComercial, _decimal4casas, '.');
                    prod.vUnCom = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorUnitario, _decimal8casas, '.');
                    prod.vProd = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorTotalProdutos, _decimal2casas, '.');
                    prod.uTrib = nfeItem.Prod_UnidadeTributavel.ToString();
                    prod.qTrib = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_QuantidadeTributavel, _decimal4casas, '.');
                    prod.vUnTrib = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorUnitarioTrib, _decimal8casas, '.');
                    // A freight of 0 leaves vFrete null, so it is not written. Discount and other
                    // charges below are likewise set only when greater than 0.
                    prod.vFrete = nfeItem.Prod_ValorTotalFrete == 0 ? null : ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorTotalFrete, _decimal2casas, '.');
                    if (nfeItem.Prod_ValorTotalDesconto > 0)
                        prod.vDesc = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorTotalDesconto, _decimal2casas, '.');

                    if (nfeItem.Prod_ValorOutro > 0)
                        prod.vOutro = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorOutro, _decimal2casas, '.');
                    
                    string indicadorTotal = string.Format("Item{0}", nfeItem.Prod_IndicadorTotal);
                    prod.indTot = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDetProdIndTot)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFeDetProdIndTot), indicadorTotal);

                    // The order item number is written only together with a purchase order number.
                    // Without one, nItemPed is left out too.
                    if (!String.IsNullOrEmpty(nfeItem.Prod_NumeroPedidoCompra))
                    {
                        prod.xPed = nfeItem.Prod_NumeroPedidoCompra;
                        prod.nItemPed = nfeItem.Prod_ItemPedidoCompra;
                    }

                    String infCpl = nfeItem.Prod_InfoAdicionais == null ? String.Empty : nfeItem.Prod_InfoAdicionais;
                    // Text over 499 characters is cut to its first 500 and then trimmed. A
                    // 600-character note therefore ends with at most 500 characters, and fewer if
                    // the cut leaves trailing spaces.
                    if (infCpl.Length > 499) infCpl = infCpl.Substring(0, 500);

                    infCpl = infCpl.Trim();

                    // Blank text after trimming is sent as null, so the element is omitted.
                    prodDet.infAdProd = (string.IsNullOrEmpty(infCpl)) ? null : infCpl;

                    prod.detExport = CriarTag_TNFeInfNFeDetProdDetExport(nfeItem);
                    prod.DI = CriarTag_TNFeInfNFeDetProdDI(nfeItem);

                    // The tax object must exist before vTotTrib is set on it below.
                    prodDet.imposto = CriarTag_TNFeInfNFeDetImposto(nfeItem, entNfe);

                    //Tag vTotTrib
                    prodDet.imposto.vTotTrib = ValidarCampo.ValidarCampoDecimal(nfeItem.Prod_ValorTotalTributos, _decimal2casas, '.');

                    // Medicines are added before fuels, so when an item has both, prod.Items holds
                    // the medicine entries first.
                    CriarTag_TNFeInfNFeDetProdMed(prod, nfeItem);
                    CriarTag_TNFeInfNFeDetProdComb(prod, nfeItem);

                    lista.Add(prodDet);
                    nProd++;
                }
            }
            return lista.ToArray();
        }

        /// <summary>
        /// Appends one medicine entry per record to prod.Items and keeps anything already there.
        /// Dates are written as yyyy-MM-dd, and the lot quantity and maximum price use 2 decimal
        /// places. Nothing changes when the list is empty.
        /// </summary>
        private void CriarTag_TNFeInfNFeDetProdMed(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDetProd prod, NFeItem nfeItem)
        {
            if (nfeItem.Medicamentos.Count == 0)
                return;

            IList<Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDetProdMed> listaMedicamentos = new List<Schemas.leiauteNFe_v3_10.TNFeInfNFeDetProdMed>();
            foreach (NFeMedicamento medicamento in nfeItem.Medicamentos)
            {
                Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDetProdMed md = new Schemas.leiauteNFe_v3_10.TNFeInfNFeDetProdMed();
              
                md.dFab = medicamento.Med_DataFabricacao.ToString("yyyy-MM-dd");
                md.dVal = medicamento.Med_DataValidade.ToString("yyyy-MM-dd");
                md.nLote = medicamento.Med_NumLote;
                md.qLote = ValidarCampo.ValidarCampoDecimal(medicamento.Med_QtdLote, _decimal2casas, '.');
                md.vPMC = ValidarCampo.ValidarCampoDecimal(medicamento.Med_PrecoMaxConsumidor, _decimal2casas, '.');

                listaMedicamentos.Add(md);
            }
            // A null Items array is replaced by an empty one so the length test below can run.
            if (prod.Items == null) {
                prod.Items = (new List<object>()).ToArray();
            }
            if (prod.Items.Length == 0) {
                prod.Items = listaMedicamentos.ToArray();
            }
            else {
                // Existing entries go first and the new medicines follow, so earlier content keeps
                // its order.
                List<object> listaItens = new List<object>();
                listaItens.AddRange(prod.Items);
                listaItens.AddRange(listaMedicamentos);
                prod.Items = listaItens.ToArray();
            }
        }

        /// <summary>
        /// Appends one fuel entry per record to prod.Items after anything already there, using the
        /// same merge as the medicine helper.
        /// </summary>
        private void CriarTag_TNFeInfNFeDetProdComb(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeDetProd prod, NFeItem nfeItem)
        {
            if (nfeItem.Combustiveis.Count == 0)
                return;

            IList<TNFeInfNFeDetProdComb> listaCombustivel = new List<TNFeInfNFeDetProdComb>();
            foreach (NFeCombustivel combustivel in nfeItem.Combustiveis)
            {
                TNFeInfNFeDetProdComb comb = new TNFeInfNFeDetProdComb();

                // A zero ANP product code aborts the whole build.
                if (combustivel.Comb_CodigoANP == 0)
                    throw new Exception("Código ANP do combustível não informado!");
                comb.cProdANP = combustivel.Comb_CodigoANP.ToString();

                // Optional values are set only when positive or non-empty, so zeros are left out
                // rather than written as 0.
                if (combustivel.Comb_PercentualGasGLP > 0)
                    comb.pMixGN = ValidarCampo.ValidarCampoDecimal(combustivel.Comb_PercentualGasGLP, _decimal4casas, '.');
                if (!String.IsNullOrEmpty(combustivel.Comb_CodigoRegistroCODIF))
                    comb.CODIF = combustivel.Comb_CodigoRegistroCODIF;
                if (combustivel.Comb_QuantidadeFaturada > 0)
                    comb.qTemp = ValidarCampo.ValidarCampoDecimal(combustivel.Comb_QuantidadeFaturada, _decimal4casas, '.');

                // Unlike the address methods, this parses the consumption state without
                // upper-casing, so the value must already match a TUf member name exactly.
                comb.UFCons = (Schemas.leiauteNFe_v3_10.TUf)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TUf), combustivel.Comb_SigraUFConsumo);

                listaCombustivel.Add(comb);
            }

            if (prod.Items == null)
            {
                prod.Items = (new List<object>()).ToArray();
            }

            if (prod.Items.Length == 0)
            {
                prod.Items = listaCombustivel.ToArray();
            }
            else
            {
                List<object> listaItens = new List<object>();
                listaItens.AddRange(prod.Items);
                listaItens.AddRange(listaCombustivel);
                prod.Items = listaItens.ToArray();
            }
        }
    }
}
