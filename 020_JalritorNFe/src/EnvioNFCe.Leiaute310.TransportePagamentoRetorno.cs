/*
 * Builds the transport, payment and additional-information parts of a layout 3.10 NF-e schema
 * object from an NFe entity, and reads a SEFAZ response XML back into that entity. The three
 * CriarTag methods each read only the NFe they are given and return a new schema object. They map
 * numeric codes to generated enum members by building member names such as "Item0" and calling
 * Enum.Parse, so a code with no matching member throws. ProcessarRetorno fills the status,
 * protocol, date and message fields on the NFe. When the derived situation is 2 and a protocol
 * exists, it hands the NFe to distribution; when the situation is 1, it forces contingency
 * emission.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using Jalritor.Util;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.UtilNFe;
namespace Jalritor.NF_e
{
    public partial class EnvioNFCe
    {
        #region Variaveis de uso comum no envio de eventos
        /// <summary>
        /// Decimal-place counts passed to ValidarCampoDecimal when formatting values; the payment
        /// value uses 2 and the volume weights use 3.
        /// </summary>
        private int _decimal2casas = 2;
        private int _decimal3casas = 3;
        private int _decimal4casas = 4;
        private int _decimal8casas = 8;
        #endregion
        
        private Schemas.leiauteNFe_v3_10.TNFeInfNFeTransp CriarTag_TNFeInfNFeTransp(NFe nfce)
        {
            Schemas.leiauteNFe_v3_10.TNFeInfNFeTransp p = new Schemas.leiauteNFe_v3_10.TNFeInfNFeTransp();
            // The freight mode becomes an enum member name, e.g. 0 gives "Item0"; a mode with no
            // such member makes Enum.Parse throw.
            string ssTipoCorex = string.Format("Item{0}", nfce.Trans_ModoFrete.ToString());
            p.modFrete = (Schemas.leiauteNFe_v3_10.TNFeInfNFeTranspModFrete)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFeTranspModFrete), ssTipoCorex);
            // Mode 9 returns a transp group with only modFrete set; carrier, vehicles and volumes
            // are skipped entirely.
            if (nfce.Trans_ModoFrete == 9) return p;
            {
                // An empty string becomes 0, as does null, since Convert.ToDecimal(null) returns
                // 0; any non-digit text such as punctuation throws FormatException.
                decimal lCPF = nfce.Trans_CPF == "" ? 0 : System.Convert.ToDecimal(nfce.Trans_CPF);
                decimal lCNPJ = nfce.Trans_CNPJ == "" ? 0 : System.Convert.ToDecimal(nfce.Trans_CNPJ);
                p.transporta = new Schemas.leiauteNFe_v3_10.TNFeInfNFeTranspTransporta();
                Schemas.leiauteNFe_v3_10.TNFeInfNFeTranspTransporta q = p.transporta;
                // A positive CNPJ takes priority; otherwise the CPF branch is used, even when the
                // CPF is empty as well.
                if (lCNPJ > 0)
                {
                    q.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType6.CNPJ;
                    // Left-pads with zeros to the fixed width, e.g. "123" becomes
                    // "00000000000123".
                    q.Item = nfce.Trans_CNPJ?.PadLeft(14, '0');
                }
                else
                {
                    q.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType6.CPF;
                    q.Item = nfce.Trans_CPF?.PadLeft(11, '0');
                }
                if (!string.IsNullOrEmpty(nfce.Trans_InscricaoEstadual)) q.IE = nfce.Trans_InscricaoEstadual;
                if (nfce.Trans_SiglaUF != null && nfce.Trans_SiglaUF != "")
                {
                    // Upper-casing lets "sp" match the TUf member SP; a value that matches no
                    // member throws.
                    Schemas.leiauteNFe_v3_10.TUf uf = (Schemas.leiauteNFe_v3_10.TUf)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TUf), nfce.Trans_SiglaUF.ToUpper());
                    q.UF = uf;
                    q.UFSpecified = true;
                }
                else
                {
                    // With UFSpecified false, the XML serializer omits the UF element instead of
                    // writing the enum default.
                    q.UFSpecified = false;
                }
                if (!string.IsNullOrEmpty(nfce.Trans_EnderecoCompleto)) q.xEnder = nfce.Trans_EnderecoCompleto;
                if (!string.IsNullOrEmpty(nfce.Trans_NomeMunicipio)) q.xMun = nfce.Trans_NomeMunicipio;
                if (!string.IsNullOrEmpty(nfce.Trans_NomeRazaoSocial)) q.xNome = nfce.Trans_NomeRazaoSocial;

                // These are parallel lists: the name at index i tells the serializer which element
                // item i becomes, so both must grow together and in the same order.
                var itensTransporte = new List<object>();
                var itensTransporteElementName = new List<Schemas.leiauteNFe_v3_10.ItemsChoiceType5>();

                if (!string.IsNullOrEmpty(nfce.VeiTrans_Placa))
                {
                    Schemas.leiauteNFe_v3_10.TVeiculo veic = new Schemas.leiauteNFe_v3_10.TVeiculo();
                    veic.placa = nfce.VeiTrans_Placa.ToUpper();
                    if (!string.IsNullOrEmpty(nfce.VeiTrans_SiglaUF))
                    {
                        Schemas.leiauteNFe_v3_10.TUf uf = (Schemas.leiauteNFe_v3_10.TUf)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TUf), nfce.VeiTrans_SiglaUF.ToUpper());
                        veic.UF = uf;
                    }
                    if (!string.IsNullOrEmpty(nfce.VeiTrans_RNTC)) veic.RNTC = nfce.VeiTrans_RNTC;
                    // The vehicle, when present, is added before any trailers, so it comes first
                    // in the serialized sequence.
                    itensTransporte.Add(veic);
                    itensTransporteElementName.Add(Schemas.leiauteNFe_v3_10.ItemsChoiceType5.veicTransp);
                }

                if (nfce.ListaReboques.Count > 0)
                {
                    Schemas.leiauteNFe_v3_10.TVeiculo reboque;
                    foreach (NFeReboque item in nfce.ListaReboques)
                    {
                        reboque = new Schemas.leiauteNFe_v3_10.TVeiculo();
                        // Unlike the vehicle, each trailer always gets its UF parsed, so an empty
                        // trailer UF throws rather than being skipped.
                        reboque.placa = item.Placa.ToUpper();
                        // The trailer UF is upper-cased before parsing, like the carrier and
                        // vehicle fields.
                        Schemas.leiauteNFe_v3_10.TUf uf = (Schemas.leiauteNFe_v3_10.TUf)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TUf), item.UF.ToUpper());
                        reboque.UF = uf;
                        if (!string.IsNullOrEmpty(item.RNTC)) reboque.RNTC = item.RNTC;
                        itensTransporte.Add(reboque);
                        itensTransporteElementName.Add(Schemas.leiauteNFe_v3_10.ItemsChoiceType5.reboque);
                    }
                }

                // When there is no vehicle and no trailer, Items and ItemsElementName stay null
                // and no such elements are written.
                if (itensTransporte.Count > 0)
                {
                    p.Items = itensTransporte.ToArray();
                    p.ItemsElementName = itensTransporteElementName.ToArray();
                }

                // Exactly one volume entry is always created, even when every volume field below
                // is empty.
                Schemas.leiauteNFe_v3_10.TNFeInfNFeTranspVol vol = new Schemas.leiauteNFe_v3_10.TNFeInfNFeTranspVol();
                p.vol = new Schemas.leiauteNFe_v3_10.TNFeInfNFeTranspVol[1];
                p.vol[0] = vol;

                if (!string.IsNullOrEmpty(nfce.Vol_Especie)) vol.esp = nfce.Vol_Especie;
                if (!string.IsNullOrEmpty(nfce.Vol_Marca)) vol.marca = nfce.Vol_Marca;
                // A numbering of "0" is treated the same as no numbering.
                if (!string.IsNullOrEmpty(nfce.Vol_Numeracao) && nfce.Vol_Numeracao != "0") vol.nVol = nfce.Vol_Numeracao;
                // Weights are only sent when positive, formatted with 3 decimal places and '.' as
                // the separator.
                if (nfce.Vol_PesoBruto > 0) vol.pesoB = UtilNFe.ValidarCampo.ValidarCampoDecimal(nfce.Vol_PesoBruto, _decimal3casas, '.');
                if (nfce.Vol_PesoLiquido > 0) vol.pesoL = UtilNFe.ValidarCampo.ValidarCampoDecimal(nfce.Vol_PesoLiquido, _decimal3casas, '.');
                if (nfce.Vol_Quantidade > 0) vol.qVol = nfce.Vol_Quantidade.ToString();

                // At most one seal is written, holding the whole Vol_nLacre string.
                if (!string.IsNullOrEmpty(nfce.Vol_nLacre))
                {
                    Schemas.leiauteNFe_v3_10.TNFeInfNFeTranspVolLacres lacres = new Schemas.leiauteNFe_v3_10.TNFeInfNFeTranspVolLacres();
                    vol.lacres = new Schemas.leiauteNFe_v3_10.TNFeInfNFeTranspVolLacres[1];
                    vol.lacres[0] = lacres;
                    lacres.nLacre = nfce.Vol_nLacre;
                }
                return p;
            }
        }
        private Schemas.leiauteNFe_v3_10.TNFeInfNFePag[] CriarTag_TNFeInfNFePag(NFe nfce)
        {
            List<Schemas.leiauteNFe_v3_10.TNFeInfNFePag> p = new List<Schemas.leiauteNFe_v3_10.TNFeInfNFePag>();
            foreach (NFeFormaPagamento item in nfce.ListaFormasPagamento)
            {
                Schemas.leiauteNFe_v3_10.TNFeInfNFePag pag = new Schemas.leiauteNFe_v3_10.TNFeInfNFePag();
                // Single-digit codes are zero-padded so that 1 gives "01" and the name "Item01",
                // while 10 stays "Item10".
                string strTipo = item.FormaPagamento.ToString().Length == 1 ? item.FormaPagamento.ToString().PadLeft(2, '0') : item.FormaPagamento.ToString();
                string ssTipoCorex = string.Format("Item{0}", strTipo);

                pag.tPag = (Schemas.leiauteNFe_v3_10.TNFeInfNFePagTPag)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFePagTPag), ssTipoCorex);
                pag.vPag = UtilNFe.ValidarCampo.ValidarCampoDecimal(item.Valor, _decimal2casas, '.');

                // The card group is built only when both the authorization number and the CNPJ are
                // present; otherwise the payment has no card data.
                if (!string.IsNullOrEmpty(item.Card_NumAutorizacao) && !string.IsNullOrEmpty(item.Card_Cnpj))
                {
                    Schemas.leiauteNFe_v3_10.TNFeInfNFePagCard card = new Schemas.leiauteNFe_v3_10.TNFeInfNFePagCard();
                    card.cAut = item.Card_NumAutorizacao;
                    card.CNPJ = item.Card_Cnpj;
                    card.tpIntegraSpecified = true;
                    // Here the integration type and card brand are not padded, so 1 yields
                    // "Item1".
                    card.tpIntegra = (Schemas.leiauteNFe_v3_10.TNFeInfNFePagCardTpIntegra)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFePagCardTpIntegra), string.Format("Item{0}", item.Card_TipoIntegracao));
                    card.tBandSpecified = true;
                    card.tBand = (Schemas.leiauteNFe_v3_10.TNFeInfNFePagCardTBand)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFePagCardTBand), string.Format("Item{0}", item.Card_Band));
                    pag.card = card;
                }
                p.Add(pag);
            }
            // An NFe with no payment forms yields an empty array, not null.
            return p.ToArray();

        }
        private Schemas.leiauteNFe_v3_10.TNFeInfNFeInfAdic CriarTag_TNFeInfNFeInfAdic(NFe nfce)
        {
            Schemas.leiauteNFe_v3_10.TNFeInfNFeInfAdic p = new Schemas.leiauteNFe_v3_10.TNFeInfNFeInfAdic();
            // The returned object always exists; infCpl stays unset when the text is null or
            // empty.
            if (nfce.Info_Complementares != string.Empty && nfce.Info_Complementares != null) p.infCpl = nfce.Info_Complementares;
            return p;
        }
        private void ProcessarRetorno(NFe nfe, XmlDocument xmlRetorno)
        {
            #region Processar retorno da rejeicao
            string strCodigoRetorno = string.Empty;
            // Reads the first cStat in document order anywhere in the response; a protNFe later
            // replaces it with its own cStat.
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0) strCodigoRetorno = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            string strMotivo = string.Empty;
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0) strMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            // The situation starts at 3 and becomes 2 for codes 100, 104 or 150 at this outer
            // level.
            int situacao = 3;
            if (strCodigoRetorno.Equals("100") || strCodigoRetorno.Equals("104") || strCodigoRetorno.Equals("150")) situacao = 2;
            #endregion

            #region Processar retorno de sucesso
            string strProtocolo = null;
            string strDataRecebimento = null;
            string strCMsg = string.Empty;
            string strxMsg = string.Empty;
            XmlDocument docProt = new XmlDocument();
            if (xmlRetorno.GetElementsByTagName("protNFe").Count > 0)
            {
                XmlNode protNFe = xmlRetorno.GetElementsByTagName("protNFe")[0];
                // Loading protNFe into its own document limits the following tag lookups to that
                // subtree.
                docProt.LoadXml(protNFe.OuterXml);
                if (docProt.GetElementsByTagName("nProt").Count > 0) strProtocolo = docProt.GetElementsByTagName("nProt")[0].InnerText;
                if (docProt.GetElementsByTagName("dhRecbto").Count > 0) strDataRecebimento = docProt.GetElementsByTagName("dhRecbto")[0].InnerText;
                if (docProt.GetElementsByTagName("cStat").Count > 0) strCodigoRetorno = docProt.GetElementsByTagName("cStat")[0].InnerText;
                // Once a protNFe exists, only its cStat of 100 or 150 gives 2 and every other code
                // gives 1. For example, an outer 104 with an inner 217 ends as 1.
                if (strCodigoRetorno.Equals("100") || strCodigoRetorno.Equals("150")) situacao = 2;
                else situacao = 1;
                if (docProt.GetElementsByTagName("xMotivo").Count > 0)
                {
                    strMotivo = docProt.GetElementsByTagName("xMotivo")[0].InnerText;
                    if (strCodigoRetorno.Equals("778") || strCodigoRetorno.Equals("779"))
                    {
                        if (strMotivo.Contains("nItem:"))
                        {
                            // Skips the seven characters of "[nItem:" and takes text up to the
                            // last "]", so "... [nItem:3]" yields "3".
                            int inicio = strMotivo.IndexOf("[nItem:") + 7;
                            string sequencialItem = strMotivo.Substring(inicio, strMotivo.LastIndexOf("]") - inicio);
                            // FirstOrDefault returns null when no item has that sequence number,
                            // leaving empty brackets in the message.
                            string codigoProduto = nfe.ListaItens
                                .Where(x => x.NumeroSequencialItem == ConversorHelper.Int(sequencialItem))
                                .Select(x => x.Prod_Codigo)
                                .FirstOrDefault();
                            strMotivo = "NCM informado no produto: [" + codigoProduto + "] não existe ou foi desativado pela Sefaz. Consulte o responsável fiscal/contábil da sua empresa para definir o NCM correto ou localize o NCM no endereço https://www.sefaz.rs.gov.br/NFE/NFE-WIZARD_NCM-CON.aspx";
                        }
                    }
                    else if (strCodigoRetorno.Equals("806"))
                    {
                        // Every item whose Prod_IcmsCst is in this fixed list is named, not only
                        // the item that caused the rejection.
                        List<int> cstcsosn = new List<int>() { 10, 30, 60, 70, 90, 201, 202, 203, 500, 900 };
                        List<string> codigosProdutos = nfe.ListaItens
                            .Where(x => cstcsosn.Contains(x.Prod_IcmsCst))
                            .Select(x => x.Prod_Codigo)
                            .ToList();
                        strMotivo = strMotivo + ". Verifique o cadastro do(s) produto(s) [" + string.Join(",", codigosProdutos) + "].";
                    }
                }
               
                    // cMsg and xMsg are read only from inside protNFe, so they stay empty when
                    // there is no protocol.
                    if (docProt.GetElementsByTagName("cMsg").Count > 0) strCMsg = docProt.GetElementsByTagName("cMsg")[0].InnerText;
                    if (docProt.GetElementsByTagName("xMsg").Count > 0) strxMsg = docProt.GetElementsByTagName("xMsg")[0].InnerText;
                
                
            }
            #endregion

            // The stored reason combines code and text, e.g. "100 - " followed by the reason.
            string strStatusRetorno = string.Format("{0} - {1}", strCodigoRetorno, strMotivo);

            nfe.cStat = strCodigoRetorno;
            nfe.Protocolo = strProtocolo;
            nfe.Situacao = situacao;
            nfe.Motivo = strStatusRetorno;
            DateTime dataRecebimento;
            // A missing or unparsable dhRecbto, including null, falls back to the local current
            // time.
            if (!DateTime.TryParse(strDataRecebimento, out dataRecebimento)) dataRecebimento = DateTime.Now;
            // The date is turned into text with the current culture before FormatHelper.DataHora
            // receives it.
            nfe.DataHoraAutorizacao = FormatHelper.DataHora(dataRecebimento.ToString());
            nfe.cMsg = strCMsg;
            nfe.xMsg = strxMsg;

            // Distribution needs both situation 2 and a protocol number; the full response XML is
            // kept on the NFe first so it is available there.
            if (situacao == 2 && !string.IsNullOrEmpty(strProtocolo))
            {
                nfe.XmlRetConsulta = xmlRetorno.OuterXml;

                DistribuicaoNFe distNFe = new DistribuicaoNFe();
                distNFe.ProcessarDocumentoParaDistribuicao(nfe);
            }
            else if (situacao == 1)
            {
                new NotaFiscalHelper().ForcarEmissaoContingencia(nfe);
            }
        }
    }
}
