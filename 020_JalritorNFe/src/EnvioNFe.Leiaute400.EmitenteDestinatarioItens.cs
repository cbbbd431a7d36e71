/*
 * Builds the NF-e layout 4.00 schema objects for referenced documents, issuer, recipient, pickup
 * and delivery places, authorized XML readers and product lines, all from one NFe entity. Each
 * builder copies entity fields into a generated schema class and leaves optional tags unset when
 * their source is empty. Coded values are mapped by prefixing "Item" to the number, or by
 * upper-casing a state abbreviation, and checking Enum.IsDefined before Enum.Parse; an unknown
 * value throws a plain Exception. The item builder depends on instance fields for GTIN defaults
 * and decimal formats, and calls further tag builders for taxes, export, import, tracking,
 * medicine, fuel and vehicle data.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00;
using Jalritor.NF_e.UtilNFe;
using Jalritor.Util;

namespace Jalritor.NF_e
{
    public partial class EnvioNFe
    {
        /// <summary>
        /// Builds the referenced fiscal-coupon tag; only the model is validated, while the COO and
        /// ECF numbers are copied unchanged.
        /// </summary>
        private TNFeInfNFeIdeNFrefRefECF CriarTag_TNFeInfNFeIdeNFrefRefECF_4_00(NFeReferenciada referenciada)
        {
            var retorno = new TNFeInfNFeIdeNFrefRefECF();
            // A model of 5 becomes "Item5", which must be a defined member name of the enum, or
            // the next check throws.
            var mod = string.Format("Item{0}", referenciada.Ref_ECF_Modelo);
            if (!Enum.IsDefined(typeof(TNFeInfNFeIdeNFrefRefECFMod), mod))
                throw new Exception("Modelos do Cupom referenciado é inválido!");
            retorno.mod = (TNFeInfNFeIdeNFrefRefECFMod)Enum.Parse(typeof(TNFeInfNFeIdeNFrefRefECFMod), mod);

            retorno.nCOO = referenciada.Ref_ECF_NumeroCOO;
            retorno.nECF = referenciada.Ref_ECF_NumeroECF;
            return retorno;
        }

        /// <summary>
        /// Builds the referenced paper NF tag; AAMM, CNPJ, number and series are copied as given,
        /// without formatting or checks.
        /// </summary>
        private TNFeInfNFeIdeNFrefRefNF CriarTag_TNFeInfNFeIdeNFrefRefNF_4_00(NFeReferenciada referenciada)
        {
            var retorno = new TNFeInfNFeIdeNFrefRefNF();
            retorno.AAMM = referenciada.Ref_NF_AnoMes;
            retorno.CNPJ = referenciada.Ref_NF_CNPJ;
            // The state code is matched the same way: a code of 35 must exist as member "Item35"
            // of TCodUfIBGE.
            var codUF = string.Format("Item{0}", referenciada.Ref_NF_CodUF);
            if (!Enum.IsDefined(typeof(TCodUfIBGE), codUF))
                throw new Exception("UF da NF Referenciada inválido!");
            retorno.cUF = (TCodUfIBGE)Enum.Parse(typeof(TCodUfIBGE), codUF);
            // The model is fixed to Item01 whatever the entity holds, so every referenced NF built
            // here carries the same model.
            retorno.mod = TNFeInfNFeIdeNFrefRefNFMod.Item01;
            retorno.nNF = referenciada.Ref_NF_NumeroNF;
            retorno.serie = referenciada.Ref_NF_Serie;
            return retorno;
        }

        /// <summary>
        /// Builds the issuer tag, including its address; the amb argument only affects the name
        /// written.
        /// </summary>
        private TNFeInfNFeEmit CriarTag_TNFeInfNFeEmit_4_00(NFe entNfe, TAmb amb)
        {
            var retorno = new TNFeInfNFeEmit();

            // Both documents are reduced to digits first, so punctuated input such as a formatted
            // CNPJ still yields a clean number.
            string doctoCnpj = ConversorHelper.SomenteNumeros(entNfe.Emit_CNPJ);
            string doctoCpf = ConversorHelper.SomenteNumeros(entNfe.Emit_CPF);
            // A non-empty CNPJ wins over the CPF; a 13-digit CNPJ "1234567000190" becomes
            // "01234567000190", and with no CNPJ the CPF is padded to 11 digits.
            string docto = (doctoCnpj.Length > 0) ? doctoCnpj.PadLeft(14, '0') : doctoCpf.PadLeft(11, '0');

            // The element name follows the padded length, so a CNPJ always lands here with length
            // 14; PadLeft never shortens, so a longer value falls to CPF.
            if (docto.Length == 14)
                retorno.ItemElementName = ItemChoiceType2.CNPJ;
            else
                retorno.ItemElementName = ItemChoiceType2.CPF;

            retorno.Item = docto;

            retorno.xNome = entNfe.Emit_NomeRazaoSocial;

            // For TAmb.Item2 the real name is replaced by the fixed homologation text, so in that
            // environment the name tag never carries the company name.
            if (amb == TAmb.Item2)
                retorno.xNome =
                    "NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";
            if (!string.IsNullOrEmpty(entNfe.Emit_NomeFantasia))
                retorno.xFant = entNfe.Emit_NomeFantasia;
            if (!string.IsNullOrEmpty(entNfe.Emit_InscricaoEstadual))
                retorno.IE = entNfe.Emit_InscricaoEstadual;
            if (!string.IsNullOrEmpty(entNfe.Emit_InscricaoEstadualST))
                retorno.IEST = entNfe.Emit_InscricaoEstadualST;
            if (!string.IsNullOrEmpty(entNfe.Emit_InscricaoMunicipal))
                retorno.IM = entNfe.Emit_InscricaoMunicipal;
            // CNAE is only written when a municipal registration is also present; a CNAE alone is
            // dropped.
            if (!string.IsNullOrEmpty(entNfe.Emit_CNAE) && !string.IsNullOrEmpty(entNfe.Emit_InscricaoMunicipal))
                retorno.CNAE = entNfe.Emit_CNAE;

            // The tax-regime number is mapped to TNFeInfNFeEmitCRT via "Item" plus the number; an
            // unknown regime aborts the whole build.
            var crt = string.Format("Item{0}", entNfe.Emit_CodigoRegimeTributario);
            if (!Enum.IsDefined(typeof(TNFeInfNFeEmitCRT), crt))
                throw new Exception("Regime Tributário do emitente inválido!");
            retorno.CRT = (TNFeInfNFeEmitCRT)Enum.Parse(typeof(TNFeInfNFeEmitCRT), crt);

            var enderEmit = retorno.enderEmit = new TEnderEmi();

            // The CEP is left-padded to eight characters, so 1310100 becomes "01310100".
            enderEmit.CEP = entNfe.Emit_CEP.ToString().PadLeft(8, '0');
            enderEmit.cMun = entNfe.Emit_CodMunicipio.ToString();

            // Country code and name are always fixed, with their Specified flags set so the
            // serializer writes both.
            enderEmit.cPais = TEnderEmiCPais.Item1058;
            enderEmit.cPaisSpecified = true;

            // DDD and phone are concatenated before stripping non-digits, so "11" and "3333-4444"
            // give "1133334444".
            enderEmit.fone = ConversorHelper.SomenteNumeros(entNfe.Emit_DDD.ToString() + entNfe.Emit_Telefone.ToString());
            // An empty street number is sent as "0" instead of being left out.
            enderEmit.nro = string.IsNullOrEmpty(entNfe.Emit_Numero) ? "0" : entNfe.Emit_Numero;

            // The abbreviation is upper-cased before matching enum member names, so "sp" and "SP"
            // both parse.
            var uf = entNfe.Emit_SiglaUF.ToUpper();
            if (!Enum.IsDefined(typeof(TUfEmi), uf))
                throw new Exception("UF do emitente inválido!");
            enderEmit.UF = (TUfEmi)Enum.Parse(typeof(TUfEmi), uf);
            enderEmit.xBairro = entNfe.Emit_Bairro;
            if (!string.IsNullOrEmpty(entNfe.Emit_Complemento))
                enderEmit.xCpl = entNfe.Emit_Complemento;
            enderEmit.xLgr = entNfe.Emit_Logradouro;
            enderEmit.xMun = entNfe.Emit_NomeMunicipio;
            enderEmit.xPais = TEnderEmiXPais.BRASIL;
            enderEmit.xPaisSpecified = true;

            return retorno;
        }

        /// <summary>
        /// Builds the recipient tag; it also writes a default indicator back into the entity it
        /// receives.
        /// </summary>
        private TNFeInfNFeDest CriarTag_TNFeInfNFeDest_4_00(NFe entNfe, TAmb amb)
        {
            // The documents are converted to decimal only to test for a nonzero value; the
            // original strings are what get padded and sent, and a non-numeric string makes
            // Convert.ToDecimal throw.
            var Dest_CPF = (entNfe.Dest_CPF == "") ? decimal.Zero : Convert.ToDecimal(entNfe.Dest_CPF);
            var Dest_CNPJ = (entNfe.Dest_CNPJ == "") ? decimal.Zero : Convert.ToDecimal(entNfe.Dest_CNPJ);

            var retorno = new TNFeInfNFeDest();

            // CNPJ takes precedence, then CPF; when both are zero or empty the foreign id is used,
            // whatever it contains.
            if (Dest_CNPJ > decimal.Zero)
            {
                retorno.ItemElementName = ItemChoiceType3.CNPJ;
                retorno.Item = entNfe.Dest_CNPJ.PadLeft(14, '0');
            }
            else if (Dest_CPF > decimal.Zero)
            {
                retorno.ItemElementName = ItemChoiceType3.CPF;
                retorno.Item = entNfe.Dest_CPF.PadLeft(11, '0');
            }
            else
            {
                retorno.ItemElementName = ItemChoiceType3.idEstrangeiro;
                retorno.Item = entNfe.Dest_IdEstrangeiro;
            }

            retorno.xNome = entNfe.Dest_NomeRazaoSocial;
            // Same homologation rule as for the issuer: TAmb.Item2 replaces the recipient name
            // with the fixed text.
            if (amb == TAmb.Item2)
                retorno.xNome =
                    "NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";

            // A zero indicator is changed to 1 on the entity itself, so callers reading
            // Dest_IndicadorIE afterwards see 1.
            entNfe.Dest_IndicadorIE = entNfe.Dest_IndicadorIE == 0 ? 1 : entNfe.Dest_IndicadorIE;
            var indIEDest = string.Format("Item{0}", entNfe.Dest_IndicadorIE);
            if (!Enum.IsDefined(typeof(TNFeInfNFeDestIndIEDest), indIEDest))
                throw new Exception("Indicador da IE do Destinatário inválido!");
            retorno.indIEDest = (TNFeInfNFeDestIndIEDest)Enum.Parse(typeof(TNFeInfNFeDestIndIEDest), indIEDest);

            // The state registration is sent only for indicators Item1 and Item9 and only when
            // filled; any other indicator drops it.
            if (retorno.indIEDest == TNFeInfNFeDestIndIEDest.Item1 || retorno.indIEDest == TNFeInfNFeDestIndIEDest.Item9)
                if (!string.IsNullOrEmpty(entNfe.Dest_InscricaoEstadual))
                    retorno.IE = entNfe.Dest_InscricaoEstadual;

            // Empty municipal registration is stored as null so the tag is omitted.
            retorno.IM = (string.IsNullOrEmpty(entNfe.Dest_InscricaoMunicipal)) ? null : entNfe.Dest_InscricaoMunicipal;
            if (!string.IsNullOrEmpty(entNfe.Dest_Suframa))
                retorno.ISUF = entNfe.Dest_Suframa;

            // Devido a um bug na sefaz que passou a rejeitar NFe quando o email do destinatário tenha mais que 60 caracteres. Deixar de informar caso ultrapasse os 60 caracteres or a partir de 29/03/2019
            if (!string.IsNullOrEmpty(entNfe.Dest_Email))
            {
                var email = entNfe.Dest_Email.Split(';').First();
                if (email.Length <= 60)
                    retorno.email = email;
            }

            var enderDest = retorno.enderDest = new TEndereco();
            enderDest.xLgr = entNfe.Dest_Logradouro;
            // As for the issuer, a missing street number is sent as "0".
            enderDest.nro = string.IsNullOrEmpty(entNfe.Dest_Numero) ? "0" : entNfe.Dest_Numero;
            enderDest.xBairro = entNfe.Dest_Bairro;

            // The neighbourhood length check of 2 to 60 characters runs only when Ide_Final is 0;
            // other values skip it entirely.
            if (entNfe.Ide_Final == 0)
            {
                if (enderDest.xBairro.Length < 2)
                    throw new Exception(
                        "A quantidade de caracteres informada no campo &quot;Bairro&quot; do cadastro do cliente é menor do que o permitido");
                if (enderDest.xBairro.Length > 60)
                    throw new Exception(
                        "A quantidade de caracteres informada no campo &quot;Bairro&quot; do cadastro do cliente é maior do que o permitido");
            }

            if (!string.IsNullOrEmpty(entNfe.Dest_Complemento))
                enderDest.xCpl = entNfe.Dest_Complemento;

            enderDest.cMun = entNfe.Dest_CodMunicipio.ToString();
            enderDest.xMun = entNfe.Dest_NomeMunicipio;
            // The recipient state is matched against TUf, which unlike the issuer enum includes
            // EX, used below for foreign addresses.
            var uf = entNfe.Dest_SiglaUF.ToUpper();
            if (!Enum.IsDefined(typeof(TUf), uf))
                throw new Exception("Sigla UF do Endereço do Destinatário inválido!");
            enderDest.UF = (TUf)Enum.Parse(typeof(TUf), uf);

            // The CEP is written only when filled and the state is not EX, so foreign addresses
            // never carry a CEP.
            if (!string.IsNullOrEmpty(entNfe.Dest_CEP))
                if (enderDest.UF != TUf.EX)
                    enderDest.CEP = entNfe.Dest_CEP.ToString().PadLeft(8, '0');

            // Country code and name come straight from the entity, unlike the issuer, whose
            // country is fixed.
            enderDest.cPais = Convert.ToString(entNfe.Dest_CodPais);
            enderDest.xPais = entNfe.Dest_NomePais;

            // The phone here is DDD plus number without stripping non-digits, unlike the issuer
            // and local-address phones.
            if (!string.IsNullOrEmpty(entNfe.Dest_Telefone))
                enderDest.fone = entNfe.Dest_DDD.ToString() + entNfe.Dest_Telefone.ToString();

            return retorno;
        }

        /// <summary>
        /// Builds the pickup-location tag, or returns null when neither CPF nor CNPJ is nonzero,
        /// meaning no pickup place is sent.
        /// </summary>
        private TLocal CriarTag_TLocal_Retirada_4_00(NFe entNfe)
        {
            var Ret_CPF = (string.IsNullOrEmpty(entNfe.Ret_CPF)) ? decimal.Zero : Convert.ToDecimal(entNfe.Ret_CPF);
            var Ret_CNPJ = (string.IsNullOrEmpty(entNfe.Ret_CNPJ)) ? decimal.Zero : Convert.ToDecimal(entNfe.Ret_CNPJ);
            if (Ret_CNPJ == decimal.Zero && Ret_CPF == decimal.Zero)
                return null;

            var retorno = new TLocal();
            // CNPJ is preferred over CPF; one of them is nonzero here because the zero-zero case
            // already returned.
            if (Ret_CNPJ > decimal.Zero)
            {
                retorno.ItemElementName = ItemChoiceType4.CNPJ;
                retorno.Item = entNfe.Ret_CNPJ.PadLeft(14, '0');
            }
            else if (Ret_CPF > decimal.Zero)
            {
                retorno.ItemElementName = ItemChoiceType4.CPF;
                retorno.Item = entNfe.Ret_CPF.PadLeft(11, '0');
            }

            retorno.cMun = entNfe.Ret_CodMunicipio.ToString();
            // The street number is copied as is; there is no "0" default here as in the issuer and
            // recipient.
            retorno.nro = entNfe.Ret_Numero;
            var uf = entNfe.Ret_SiglaUF.ToUpper();
            if (!Enum.IsDefined(typeof(TUf), uf))
                throw new Exception("UF do local de retirada inválido!");
            retorno.UF = (TUf)Enum.Parse(typeof(TUf), uf);
            retorno.xBairro = entNfe.Ret_Bairro;

            // Unlike the recipient, the 2 to 60 character neighbourhood rule always applies to the
            // pickup address.
            if (retorno.xBairro.Length < 2)
                throw new Exception("A quantidade de caracteres informada no campo &quot;Bairro&quot; do endereço de retirada " +
                                    "é menor do que o permitido");
            if (retorno.xBairro.Length > 60)
                throw new Exception("A quantidade de caracteres informada no campo &quot;Bairro&quot; do endereço de retirada " +
                                    "é maior do que o permitido");

            if (!string.IsNullOrEmpty(entNfe.Ret_Complemento))
                retorno.xCpl = entNfe.Ret_Complemento;

            // Phone is sent only when it has visible text, and then only its digits.
            if (!string.IsNullOrWhiteSpace(entNfe.Ret_Telefone))
                retorno.fone = ConversorHelper.SomenteNumeros(entNfe.Ret_Telefone);

            retorno.xLgr = entNfe.Ret_Logradouro;
            retorno.xMun = entNfe.Ret_NomeMunicipio;
            if (!string.IsNullOrEmpty(entNfe.Ret_NomeEntregador))
            {
                retorno.xNome = entNfe.Ret_NomeEntregador;
            }

            // The CEP keeps only its digits and is not padded, so it is sent with whatever digit
            // count the entity holds.
            if (!string.IsNullOrEmpty(entNfe.Ret_CEP))
                retorno.CEP = ConversorHelper.SomenteNumeros(entNfe.Ret_CEP);

            return retorno;
        }

        /// <summary>
        /// Builds the delivery-location tag with the same rules as pickup, returning null when no
        /// document is nonzero.
        /// </summary>
        private TLocal CriarTag_TLocal_Entrega_4_00(NFe entNfe)
        {
            // Only an exact empty string counts as missing here, while pickup also treats null
            // that way through IsNullOrEmpty.
            var Ent_CPF = (entNfe.Ent_CPF == "") ? decimal.Zero : Convert.ToDecimal(entNfe.Ent_CPF);
            var Ent_CNPJ = (entNfe.Ent_CNPJ == "") ? decimal.Zero : Convert.ToDecimal(entNfe.Ent_CNPJ);
            if (Ent_CNPJ == decimal.Zero && Ent_CPF == decimal.Zero)
                return null;

            var retorno = new TLocal();

            if (Ent_CNPJ > decimal.Zero)
            {
                retorno.ItemElementName = ItemChoiceType4.CNPJ;
                retorno.Item = entNfe.Ent_CNPJ.PadLeft(14, '0');
            }
            else if (Ent_CPF > decimal.Zero)
            {
                retorno.ItemElementName = ItemChoiceType4.CPF;
                retorno.Item = entNfe.Ent_CPF.PadLeft(11, '0');
            }

            retorno.cMun = entNfe.Ent_CodMunicipio.ToString();
            retorno.nro = entNfe.Ent_Numero;
            var uf = entNfe.Ent_SiglaUF.ToUpper();
            if (!Enum.IsDefined(typeof(TUf), uf))
                throw new Exception("UF do local da entrega inválido!");
            retorno.UF = (TUf)Enum.Parse(typeof(TUf), uf);
            retorno.xBairro = entNfe.Ent_Bairro;

            // The neighbourhood must be 2 to 60 characters for every delivery address, regardless
            // of Ide_Final.
            if (retorno.xBairro.Length < 2)
                throw new Exception("A quantidade de caracteres informada no campo &quot;Bairro&quot; do endereço de entrega " +
                                    "é menor do que o permitido");
            if (retorno.xBairro.Length > 60)
                throw new Exception("A quantidade de caracteres informada no campo &quot;Bairro&quot; do endereço de entrega " +
                                    "é maior do que o permitido");

            // The complement is assigned even when empty, whereas pickup leaves xCpl unset in that
            // case.
            retorno.xCpl = entNfe.Ent_Complemento;

            if (!string.IsNullOrWhiteSpace(entNfe.Ent_Telefone))
                retorno.fone = ConversorHelper.SomenteNumeros(entNfe.Ent_Telefone);

            retorno.xLgr = entNfe.Ent_Logradouro;
            retorno.xMun = entNfe.Ent_NomeMunicipio;
            if (!string.IsNullOrEmpty(entNfe.Ent_NomeRecebedor))
            {
                retorno.xNome = entNfe.Ent_NomeRecebedor;
            }

            if (!string.IsNullOrEmpty(entNfe.Ent_CEP))
                retorno.CEP = ConversorHelper.SomenteNumeros(entNfe.Ent_CEP);

            return retorno;
        }

        /// <summary>
        /// Builds the list of parties authorized to download the XML; an empty list in the entity
        /// gives an empty array.
        /// </summary>
        private TNFeInfNFeAutXML[] CriarTag_TNFeInfNFeAutXML_4_00(NFe entNfe)
        {
            IList<TNFeInfNFeAutXML> retorno = new List<TNFeInfNFeAutXML>();
            if (entNfe.ListaAutorizacaoXML.Count > 0)
            {
                foreach (NFeAutorizacaoXML item in entNfe.ListaAutorizacaoXML)
                {
                    if (!string.IsNullOrEmpty(item.CPF_CNPJ))
                    {
                        // Length alone picks the tag: 11 characters become a CPF and 14 a CNPJ;
                        // entries of any other length are skipped without error.
                        if (item.CPF_CNPJ.Length == 11)
                        {
                            var newItem = new TNFeInfNFeAutXML();
                            newItem.Item = item.CPF_CNPJ.PadLeft(11, '0');
                            newItem.ItemElementName = ItemChoiceType5.CPF;
                            retorno.Add(newItem);
                        }
                        else if (item.CPF_CNPJ.Length == 14)
                        {
                            var newItem = new TNFeInfNFeAutXML();
                            newItem.Item = item.CPF_CNPJ.PadLeft(14, '0');
                            newItem.ItemElementName = ItemChoiceType5.CNPJ;
                            retorno.Add(newItem);
                        }
                    }
                }
            }

            return retorno.ToArray();
        }

        /// <summary>
        /// Builds one det entry per entity item, in list order, each with product data, taxes and
        /// optional detail groups.
        /// </summary>
        private TNFeInfNFeDet[] CriarTag_TNFeInfNFeDet_4_00(NFe entNfe)
        {
            IList<TNFeInfNFeDet> retorno = new List<TNFeInfNFeDet>();
            if (entNfe.ListaItens.Count > 0)
            {
                int i = 1;
                foreach (NFeItem item in entNfe.ListaItens)
                {
                    var det = new TNFeInfNFeDet();
                    // Item numbers run from 1 upward in the order of ListaItens, so the third item
                    // gets nItem "3".
                    det.nItem = i.ToString();

                    var prod = det.prod = new TNFeInfNFeDetProd();
                    prod.cProd = item.Prod_Codigo;

                    string cEAN = string.Empty;
                    string cEANTrib = string.Empty;
                    // The instance flag sets the default for both barcode fields to "SEM GTIN";
                    // without it they default to empty, and valid codes below override either
                    // default.
                    if (_enviarSemGtinEmProdutosSemCodigoBarras)
                    {
                        cEAN = "SEM GTIN";
                        cEANTrib = "SEM GTIN";
                    }

                    if (!item.Prod_ProdutoSemGTIN)
                    {
                        if (!string.IsNullOrEmpty(item.Prod_CodigoEAN))
                        {
                            // Only codes of 8, 12, 13 or 14 characters are accepted; any other
                            // length keeps the default chosen above.
                            switch (item.Prod_CodigoEAN.Length)
                            {
                                case 8:
                                case 12:
                                case 13:
                                case 14:
                                    cEAN = item.Prod_CodigoEAN;
                                    break;
                                default:
                                    break;
                            }
                        }

                        if (!string.IsNullOrEmpty(item.Prod_CodEANTrib))
                        {
                            switch (item.Prod_CodEANTrib.Length)
                            {
                                case 8:
                                case 12:
                                case 13:
                                case 14:
                                    cEANTrib = item.Prod_CodEANTrib;
                                    break;
                                default:
                                    break;
                            }
                        }

                        // A valid taxable barcode fills a missing commercial one: an EAN of 10
                        // characters with a 13-character taxable code ends with both set to the
                        // taxable code.
                        if (!string.IsNullOrEmpty(cEANTrib) && (string.IsNullOrEmpty(cEAN) || cEAN == "SEM GTIN"))
                        {
                            cEAN = cEANTrib;
                        }

                        // A real commercial barcode with no taxable barcode aborts the build, e.g.
                        // a 13-character EAN with an empty Prod_CodEANTrib throws naming the
                        // product code.
                        if ((string.IsNullOrEmpty(cEANTrib) || cEANTrib == "SEM GTIN") && (!string.IsNullOrEmpty(cEAN) && cEAN != "SEM GTIN"))
                        {
                            throw new Exception("Produto [" + item.Prod_Codigo + "] precisa ter o código de barras do item (EAN 13)");
                        }
                    }
                    else
                    {
                        // Items marked as having no GTIN always send "SEM GTIN" in both fields,
                        // ignoring any stored codes and the instance flag.
                        cEAN = "SEM GTIN";
                        cEANTrib = "SEM GTIN";
                    }

                    // cBarraTrib is copied only together with a non-empty cBarra and is not
                    // checked itself.
                    if (!string.IsNullOrEmpty(item.Prod_cBarra))
                    {
                        prod.cBarra = item.Prod_cBarra;
                        prod.cBarraTrib = item.Prod_cBarraTrib;
                    }

                    prod.cEAN = cEAN;
                    prod.cEANTrib = cEANTrib;

                    prod.xProd = item.Prod_Descricao;
                    // Descriptions over 120 characters abort the build instead of being truncated.
                    if (prod.xProd.Length > 120)
                        throw new Exception("Descrição do produto [" + prod.xProd + "] excedeu o tamanho máximo de 120 caracteres permitidos no XML da NF-e.");


                    prod.NCM = item.Prod_NCM;

                    if (!string.IsNullOrEmpty(item.Prod_CodigoExTIPI))
                        prod.EXTIPI = item.Prod_CodigoExTIPI;

                    if (!string.IsNullOrEmpty(item.Prod_CEST))
                        prod.CEST = item.Prod_CEST;

                    if (!string.IsNullOrEmpty(item.Prod_CodigoBeneficioFiscal))
                        prod.cBenef = item.Prod_CodigoBeneficioFiscal;

                    var cfop = string.Format("{0}", item.Prod_CFOP);
                    prod.CFOP = cfop;

                    prod.uCom = item.Prod_UnidadeComercial;
                    // Quantities are formatted with the four-place field, unit values with the
                    // eight-place field and totals with the two-place field, all with '.' as
                    // separator.
                    prod.qCom = ValidarCampo.ValidarCampoDecimal(item.Prod_QuantidadeComercial,
                                  _decimal4casas, '.');
                    prod.vUnCom = ValidarCampo.ValidarCampoDecimal(item.Prod_ValorUnitario,
                                    _decimal8casas, '.');
                    prod.vProd = ValidarCampo.ValidarCampoDecimal(item.Prod_ValorTotalProdutos,
                                   _decimal2casas, '.');
                    prod.uTrib = item.Prod_UnidadeTributavel.ToString();
                    prod.qTrib = ValidarCampo.ValidarCampoDecimal(item.Prod_QuantidadeTributavel,
                                   _decimal4casas, '.');
                    prod.vUnTrib = ValidarCampo.ValidarCampoDecimal(item.Prod_ValorUnitarioTrib,
                                     _decimal8casas, '.');
                    // A zero freight value leaves vFrete null so the tag is omitted.
                    prod.vFrete = (item.Prod_ValorTotalFrete == decimal.Zero) ? null
                                    : ValidarCampo.ValidarCampoDecimal(item.Prod_ValorTotalFrete,
                                        _decimal2casas, '.');
                    // Insurance, discount and other charges are written only when above zero, so
                    // zero or negative values omit the tag.
                    if (item.Prod_ValorTotalSeguro > decimal.Zero)
                        prod.vSeg = ValidarCampo.ValidarCampoDecimal(item.Prod_ValorTotalSeguro, _decimal2casas, '.');
                    if (item.Prod_ValorTotalDesconto > decimal.Zero)
                        prod.vDesc = ValidarCampo.ValidarCampoDecimal(item.Prod_ValorTotalDesconto, _decimal2casas, '.');
                    if (item.Prod_ValorOutro > decimal.Zero)
                        prod.vOutro = ValidarCampo.ValidarCampoDecimal(item.Prod_ValorOutro, _decimal2casas, '.');

                    // The total indicator is mapped like the other codes, "Item" plus the number,
                    // and an unknown value throws.
                    var indTot = string.Format("Item{0}", item.Prod_IndicadorTotal);
                    if (!Enum.IsDefined(typeof(TNFeInfNFeDetProdIndTot), indTot))
                        throw new Exception(" Indicador se o valor do item faz parte do total da NF inválido!");

                    prod.indTot = (TNFeInfNFeDetProdIndTot)Enum.Parse(typeof(TNFeInfNFeDetProdIndTot), indTot);

                    if (!string.IsNullOrWhiteSpace(item.Prod_NumeroPedidoCompra))
                    {
                        // Order number and item are sent only when the order number has at most 15
                        // characters; a longer one drops both silently.
                        if (item.Prod_NumeroPedidoCompra.Length <= 15)
                        {
                            prod.xPed = item.Prod_NumeroPedidoCompra;
                            prod.nItemPed = item.Prod_ItemPedidoCompra;
                        }
                    }

                    string infAdProd = (item.Prod_InfoAdicionais == null ? string.Empty : item.Prod_InfoAdicionais);
                    // Extra information is cut to its first 500 characters, then trimmed, so the
                    // final text can be shorter than 500; a blank result is sent as null.
                    if (infAdProd.Length > 499) { infAdProd = infAdProd.Substring(0, 500); }

                    infAdProd = infAdProd.Trim();
                    det.infAdProd = (string.IsNullOrEmpty(infAdProd) ? null : infAdProd);


                    prod.detExport = CriarTag_TNFeInfNFeDetProdDetExport_4_00(item);
                    prod.DI = CriarTag_TNFeInfNFeDetProdDI_4_00(item);
                    if (!string.IsNullOrEmpty(item.Prod_NumeroFCI))
                        prod.nFCI = item.Prod_NumeroFCI;

                    prod.rastro = CriarTag_TNFeInfNFeDetProdRastro_4_00(item);

                    // Taxes must be built before the CSOSN check, the return-tax tag and vTotTrib,
                    // which is set on the det.imposto object returned here.
                    det.imposto = CriarTag_TNFeInfNFeDetImposto_4_00(item, entNfe);

                    ValidaCSOSNProduto(item, entNfe);

                    det.impostoDevol = CriarTag_TNFeInfNFeDetImpostoDevol_4_00(item, entNfe);

                    det.imposto.vTotTrib = ValidarCampo.ValidarCampoDecimal(item.Prod_ValorTotalTributos, _decimal2casas, '.');

                    // These three calls fill medicine, fuel and vehicle data directly on prod
                    // instead of returning a value; the vehicle one also receives the operation
                    // type.
                    CriarTag_TNFeInfNFeDetProdMed_4_00(prod, item);
                    CriarTag_TNFeInfNFeDetProdComb_4_00(prod, item);
                    CriarTag_TNFeInfNFeDetProdVeicProd_4_00(prod, item, entNfe.TipoOperacaoVeiculos);


                    retorno.Add(det);
                    i++;
                }
            }
            return retorno.ToArray();
        }
    }
}
