/*
 * Builds a GNRE batch XML holding one guide from a GuiaRecolhimento entity, passes it to
 * validation, transmits it with the configured certificate and returns the guide number read from
 * the service response. EnviarGNRE checks the certificate, then calls GerarXML. GerarXML calls
 * GerarGuia, which fills a fixed six-slot pair of parallel arrays through AdicionarElemento and
 * per-state lookup helpers. The response then goes to ProcessarRetorno. Several helpers turn the
 * state code string into TUf with PegarTUF, so an unrecognized code is handled everywhere as DF.
 * The only state held between calls is the configuration given to the constructor.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using System.Globalization;
using Jalritor.Integracoes.GuiaRecolhimento.GNRE.Schemas.lote_gnre_v2_00;
using Evvavex.Util;
using Evvavex.Serialization.Xml;


namespace Jalritor.Integracoes.GuiaRecolhimento.GNRE
{
    /// <summary>
    /// Each EnviarGNRE call creates its own Transmissao, so nothing but the configuration is
    /// carried from one send to the next.
    /// </summary>
    public class Envio
    {
        /// <summary>
        /// Set only by the constructor; EnviarGNRE reads its Certificado and AmbienteGNRE on every
        /// call.
        /// </summary>
        public Entidades.Configuracao configuracao { get; private set; }

        /// <summary>
        /// No null check is made here; a null configuration fails at the first Certificado access
        /// in EnviarGNRE, inside the try, and is rethrown wrapped.
        /// </summary>
        public Envio(Entidades.Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public string EnviarGNRE(Entidades.GuiaRecolhimento GuiaRecolhimento)
        {
            try
            {
                // The certificate is checked before any XML is built, so a missing certificate
                // costs no serialization or network work.
                if (configuracao.Certificado == null)
                {
                    throw new Exception("Certificado digital não está instalado!");
                }

                // The expiration string from the certificate is converted with
                // ConversorHelper.Date and compared with the local clock; an expired certificate
                // stops the send with its expiration date in the message.
                if (ConversorHelper.Date(configuracao.Certificado.GetExpirationDateString()) < DateTime.Now)
                {
                    throw new Exception(string.Format("Certificado Vencido em {0}", configuracao.Certificado.GetExpirationDateString()));
                }

                //Gerar XML
                var xDocument = GerarXML(GuiaRecolhimento);

                //Validar XML de Envio
                UtilGNRE.ValidarXML.ValidarXMLEnvio(xDocument);

                // A new transmitter per call; the response XmlNode goes straight to
                // ProcessarRetorno.
                Transmissao objTransmissao = new Transmissao();
                // The reception URL is chosen from the configured GNRE environment, so the same
                // code can target different environments.
                var retorno = objTransmissao.Transmitir(xDocument, URL.PegarUrlRecepcaoLoteGNRE(configuracao.AmbienteGNRE), configuracao.Certificado);

                //Tratar Retorno
                return ProcessarRetorno(retorno);
            }
            catch(Exception ex)
            {
                // Every exception raised in the try, including those from ProcessarRetorno, is
                // rethrown as a plain Exception with the same message and the original kept as
                // InnerException.
                throw new Exception(ex.Message, ex);
            }
            
        }

        /// <summary>
        /// Returns the guide number only when the response carries a situacaoRecepcao with codigo
        /// and descricao, codigo is "100" and a numero element exists. A non-"100" code throws with
        /// the code and description; every other shape throws the generic unexpected-response
        /// error.
        /// </summary>
        private string ProcessarRetorno(XmlNode retorno)
        {
            // The ns1 prefix is bound to the GNRE namespace so the XPath queries below match the
            // namespace-qualified elements in the response.
            XmlNamespaceManager xnm = new XmlNamespaceManager(new NameTable());
            xnm.AddNamespace("ns1", "http://www.gnre.pe.gov.br");
            // The leading // searches the whole response for the first situacaoRecepcao element.
            XmlNode situacaoRecepcaoNode = retorno.SelectSingleNode("//ns1:situacaoRecepcao", xnm);
            if (situacaoRecepcaoNode != null)
            {
                // A path starting with // is evaluated from the document root even when called on
                // a node, so this takes the first codigo element anywhere in the response.
                string codigo = situacaoRecepcaoNode.SelectSingleNode("//ns1:codigo", xnm)?.InnerText;
            
                string descricao = situacaoRecepcaoNode.SelectSingleNode("//ns1:descricao", xnm)?.InnerText;
                // If either text is missing, control skips to the unexpected-response exception at
                // the end.
                if (codigo != null && descricao != null)
                {
                    // Example: codigo "100" goes on to look for numero; codigo "200" with
                    // descricao "X" throws "Código de erro 200: X".
                    if ((codigo == "100"))
                    {
                        // Searched from the document root as well; the first numero in the
                        // response is returned.
                        XmlNode numeroGuiaNode = retorno.SelectSingleNode("//ns1:numero", xnm);
                        // A "100" response without numero also falls through to the
                        // unexpected-response exception.
                        if(numeroGuiaNode != null)
                        {
                            var numero = numeroGuiaNode.InnerText;
                            return numero;
                        }
                    }
                    else
                    {
                        throw new Exception("Código de erro " + codigo + ": " + descricao);
                    }
                }
            }
            //Caso chegue aqui é por que o retorno não foi processado corretamente pelo Web Serivce
            throw new Exception("Resposta inesperada do serviço GNRE." );
        }

        //Gera a guia e coloca dentro de um lote, sendo assim há como gerar lote com 1 guia somente
        private XmlDocument GerarXML(Entidades.GuiaRecolhimento guiaRecolhimento)
        {
            // The batch always holds exactly one guide, stored in a one-element array.
            var lote = new TLote_GNRE() {versao = "2.00" };
            var guia = new TLote_GNRETDadosGNRE();
            lote.guias = new TLote_GNRETDadosGNRE[1];
            var doc = new XmlDocument();

            guia = GerarGuia(guiaRecolhimento);
            lote.guias[0] = guia;
            // The filled batch object is serialized into the XmlDocument that EnviarGNRE validates
            // and sends.
            doc = XmlHelper.Serialize(lote, null);

            return doc;
        }

        /// <summary>
        /// Items and ItemsElementName are parallel arrays: slot i holds a value and the element
        /// name it is written as. They are filled in this order: ufFavorecida, tipoGnre,
        /// contribuinteEmitente, itensGNRE, valorGNRE, dataPagamento. That is six slots, matching
        /// itensCount, and adding a slot without raising the count throws IndexOutOfRangeException.
        /// </summary>
        private TLote_GNRETDadosGNRE GerarGuia(Entidades.GuiaRecolhimento guiaRecolhimento)
        {   
            var guia = new TLote_GNRETDadosGNRE();
            // Counts the slots filled so far; AdicionarElemento advances it through ref.
            int itemIndex = 0;
            guia.versao = TLote_GNRETDadosGNREVersao.Item200;

            //Elementos obrigatórios
            int itensCount = 6;
            // Both arrays get the same length so every value has a matching element name.
            guia.Items = new object[itensCount];
            guia.ItemsElementName = new ItemsChoiceType[itensCount];

            // The first slot is filled inline, with the same effect as an AdicionarElemento call.
            guia.Items[itemIndex] = PegarTUF(guiaRecolhimento.UfFavorecida);
            guia.ItemsElementName[itemIndex] = ItemsChoiceType.ufFavorecida;
            itemIndex++;

            AdicionarElemento(ref guia, TLote_GNRETDadosGNRETipoGnre.Item0, ItemsChoiceType.tipoGnre, ref itemIndex);

            TLote_GNRETDadosGNREContribuinteEmitente contrib = new TLote_GNRETDadosGNREContribuinteEmitente();
            // The emitter object is stored in its slot before it is populated; it is a reference,
            // so the fields set below still appear when the batch is serialized.
            AdicionarElemento(ref guia, contrib, ItemsChoiceType.contribuinteEmitente, ref itemIndex);

            TIdentificacao2 identific = new TIdentificacao2();
            contrib.identificacao = identific;

            // Without a state registration the emitter is identified by CNPJ and its full address
            // is sent; with one, only the IE is set and the address fields stay unset.
            if (string.IsNullOrEmpty(guiaRecolhimento.InscricaoEstadualEmitente))
            {
                identific.CNPJ = guiaRecolhimento.CnpjEmitente;
                contrib.cep = TextoHelper.SomenteNumeros(guiaRecolhimento.CepEmitente);
                contrib.endereco = guiaRecolhimento.EnderecoEmitente;
                // Substring(2, 5) keeps characters 2 to 6, for example "3550308" becomes "50308";
                // a code shorter than seven characters throws ArgumentOutOfRangeException.
                contrib.municipio = guiaRecolhimento.MunicipioEmitente.Substring(2, 5);//Apenas os 5 dígitos do município
                contrib.razaoSocial = guiaRecolhimento.RazaoSocialEmitenteConvenio;
                contrib.uf = PegarTUF(guiaRecolhimento.UfEnderecoEmitente);
                // Without this flag the XmlSerializer would omit the uf element.
                contrib.ufSpecified = true;
            }
            else
            {
                identific.IE = TextoHelper.SomenteNumeros(guiaRecolhimento.InscricaoEstadualEmitente);
            }


            TLote_GNRETDadosGNREItensGNRE itensGNRE = new TLote_GNRETDadosGNREItensGNRE();
            // Added before the item is built, relying on the same reference behaviour as the
            // emitter slot.
            AdicionarElemento(ref guia, itensGNRE, ItemsChoiceType.itensGNRE, ref itemIndex);

            TLote_GNRETDadosGNREItensGNREItem Item1 = new TLote_GNRETDadosGNREItensGNREItem();
            // The guide always carries a single item.
            itensGNRE.item = new TLote_GNRETDadosGNREItensGNREItem[1];
            itensGNRE.item[0] = Item1;

            Item1.receita = guiaRecolhimento.Receita;
            // May be null when no state and receita rule in PegarCodigoDetalhamento matches.
            Item1.detalhamentoReceita = PegarCodigoDetalhamento(guiaRecolhimento);
            // Convenio is assigned only when present, so an empty value leaves the field unset.
            if (!string.IsNullOrEmpty(guiaRecolhimento.Convenio))
            {
                Item1.convenio = guiaRecolhimento.Convenio;
            }
            //------------------------ INÍCIO DA REFERENCIA ----------------------------
            TLote_GNRETDadosGNREItensGNREItemReferencia referencia = new TLote_GNRETDadosGNREItensGNREItemReferencia();
            // The period is fixed to Item0; only year and month come from DataReferencia.
            referencia.periodo = TLote_GNRETDadosGNREItensGNREItemReferenciaPeriodo.Item0;
            // The Specified flags make the serializer emit periodo and mes.
            referencia.periodoSpecified = true;
            referencia.ano = guiaRecolhimento.DataReferencia.Year.ToString();
            // For example, a reference date in March gives TMes.Item03.
            referencia.mes = PegarMesReferencia(guiaRecolhimento.DataReferencia);
            referencia.mesSpecified = true;
            Item1.referencia = referencia;
            //------------------------ FIM DA REFERENCIA ----------------------------

            Item1.documentoOrigem = PegarDocumentoOrigem(guiaRecolhimento);

            // Only the empty string is excluded here; a null code passes the test and is assigned
            // as null.
            if (guiaRecolhimento.CodigoProdutoPredominante != string.Empty)
            {
                Item1.produto = guiaRecolhimento.CodigoProdutoPredominante;
            }

            // Due date is written as year-month-day, for example "2024-03-15".
            Item1.dataVencimento = guiaRecolhimento.DataVencimento.ToString("yyyy-MM-dd");

            //------------------------ INÍCIO DO VALOR PRINCIPAL ----------------------------
            TLote_GNRETDadosGNREItensGNREItemValor valorPrincipal = new TLote_GNRETDadosGNREItensGNREItemValor();
            // One value entry, of type Item11, holding the total formatted the same way as the
            // guide's valorGNRE slot.
            Item1.valor = new TLote_GNRETDadosGNREItensGNREItemValor[1];
            Item1.valor[0] = valorPrincipal;
            valorPrincipal.tipo = TLote_GNRETDadosGNREItensGNREItemValorTipo.Item11;//Valor Principal
            // Written with the invariant culture, for example "1234.56".
            valorPrincipal.Value = ConversorHelper.DecimalABNT(guiaRecolhimento.ValorTotal).ToString(CultureInfo.InvariantCulture);
            //------------------------ FIM DO VALOR PRINCIPAL ----------------------------

            //------------------------ INÍCIO DOS CAMPOS EXTRAS ----------------------------
            Item1.camposExtras = new TLote_GNRETDadosGNREItensGNREItemCampoExtra[1];
            // Exactly one extra field, chosen per state by GerarCamposExtras.
            Item1.camposExtras[0] = GerarCamposExtras(guiaRecolhimento);
            //------------------------ FIM DOS CAMPOS EXTRAS ----------------------------

            //------------------------ INÍCIO TAG CONTRIBUINTE DESTINATÁRIO ----------------------------
            TLote_GNRETDadosGNREItensGNREItemContribuinteDestinatario contribDest = new TLote_GNRETDadosGNREItensGNREItemContribuinteDestinatario();
            // The recipient element is always created, even when only an IE is known.
            Item1.contribuinteDestinatario = contribDest;
            TIdentificacao2 identif = new TIdentificacao2();
            contribDest.identificacao = identif;
            // Without IE, CNPJ wins over CPF, and name and municipality are also sent; with IE
            // only the IE is set.
            if (string.IsNullOrEmpty(guiaRecolhimento.InscricaoEstadualDestinatario))
            {
                if (string.IsNullOrEmpty(guiaRecolhimento.CnpjDestinatario))
                    identif.CPF = guiaRecolhimento.CpfDestinatario;
                else
                    identif.CNPJ = guiaRecolhimento.CnpjDestinatario;
                // Names longer than 60 characters are cut to the first 60, for example a
                // 75-character name keeps its first 60; a null name throws here.
                if (guiaRecolhimento.RazaoSocialDestinatario.Length > 60)
                    contribDest.razaoSocial = guiaRecolhimento.RazaoSocialDestinatario.Substring(0, 60);
                else
                    contribDest.razaoSocial = guiaRecolhimento.RazaoSocialDestinatario;
                //Apenas os 5 dígitos do município
                contribDest.municipio = guiaRecolhimento.MunicipioDestinatario.Substring(2, 5);
            }
            else
            {
                identif.IE = TextoHelper.SomenteNumeros(guiaRecolhimento.InscricaoEstadualDestinatario);
            }
            //------------------------ FIM ------------------------

            AdicionarElemento(ref guia, ConversorHelper.DecimalABNT(guiaRecolhimento.ValorTotal).ToString(CultureInfo.InvariantCulture), ItemsChoiceType.valorGNRE, ref itemIndex);//Valor Total da Guia

            // Sixth and last slot; after it itemIndex equals 6, the array length.
            AdicionarElemento(ref guia, guiaRecolhimento.DataPagamento.ToString("yyyy-MM-dd"), ItemsChoiceType.dataPagamento, ref itemIndex);

            return guia;
        }

        /// <summary>
        /// Returns a revenue detail code only for AL, MT, AC and TO with particular receita values,
        /// and null in every other case. MT also looks at the emitter IE. This check uses
        /// IsNullOrWhiteSpace, while GerarGuia uses IsNullOrEmpty, so a whitespace-only IE counts
        /// as blank here but as present there.
        /// </summary>
        private string PegarCodigoDetalhamento(Entidades.GuiaRecolhimento guiaRecolhimento)
        {
            switch (PegarTUF(guiaRecolhimento.UfFavorecida))
            {
                case TUf.AL:
                    if (guiaRecolhimento.Receita == "100129")
                    {
                        return "000084";
                    }
                    else
                    {
                        return null;
                    }
                case TUf.MT:
                    switch (guiaRecolhimento.Receita)
                    {
                        // Example: MT, receita "100102" and a blank IE gives "000055"; with an IE
                        // it gives "000109".
                        case "100102":
                            if (string.IsNullOrWhiteSpace(guiaRecolhimento.InscricaoEstadualEmitente))
                                return "000055";
                            else
                                return "000109";

                        case "100099":
                            if (string.IsNullOrWhiteSpace(guiaRecolhimento.InscricaoEstadualEmitente))
                                return "000105";
                            else
                                return "000106";

                        case "100129":
                            return "000057";
                    }
                    // An MT receita not listed above gets no detail code.
                    return null;
                case TUf.AC:
                    if (guiaRecolhimento.Receita == "100099")
                    {
                        return "000021";
                    }
                    else
                    {
                        return null;
                    }
                case TUf.TO:
                    if (guiaRecolhimento.Receita == "100099")
                    {
                        return "000003";
                    }
                    else
                    {
                        return null;
                    }
                default:
                    return null;
            }
        }

        /// <summary>
        /// For RJ the extra field is today's date with code 117; for every other state it is the
        /// NF-e access key with the code from PegarCodigoCampoExtraChaveAcesso, which may be 0.
        /// </summary>
        private TLote_GNRETDadosGNREItensGNREItemCampoExtra GerarCamposExtras(Entidades.GuiaRecolhimento guiaRecolhimento)
        {
            TLote_GNRETDadosGNREItensGNREItemCampoExtra campoExtra = new TLote_GNRETDadosGNREItensGNREItemCampoExtra();
            switch (PegarTUF(guiaRecolhimento.UfFavorecida))
            {
                case TUf.RJ:
                    // Uses the clock at build time, not DataReferencia or DataVencimento.
                    campoExtra.valor = DateTime.Now.ToString("yyyy-MM-dd");
                    campoExtra.codigo = PegarCodigoCampoExtraDataEmissao(guiaRecolhimento.UfFavorecida);
                    break;
                default:
                    campoExtra.valor = guiaRecolhimento.ChaveNFe;
                    campoExtra.codigo = PegarCodigoCampoExtraChaveAcesso(guiaRecolhimento);
                    break;
            }
            return campoExtra;
        }

        /// <summary>
        /// Only RJ yields a code, 117; any other state gets 0. GerarCamposExtras calls this only
        /// for RJ.
        /// </summary>
        private int PegarCodigoCampoExtraDataEmissao(string uf)
        {
            switch (PegarTUF(uf))
            {
                case TUf.RJ:
                    return 117;
                default: //Não utilizado
                    return 0;
            }
        }

        /// <summary>
        /// The code is picked first by ICMS type and then by favoured state. Example: DIFAL to PR
        /// gives 107; MS gives 88 for DIFAL but 27 for ICMS ST. Any pair not listed, including a
        /// TipoGNRE outside these four cases, gives 0.
        /// </summary>
        private int PegarCodigoCampoExtraChaveAcesso(Entidades.GuiaRecolhimento guiaRecolhimento)
        {
            switch (guiaRecolhimento.TipoGNRE)
            {
                case Enumerados.TipoICMS.DIFAL: //DIFAL
                    switch (PegarTUF(guiaRecolhimento.UfFavorecida))
                    {
                        case TUf.PR:
                            return 107;
                        case TUf.PB:
                            return 99;
                        case TUf.MS:
                            return 88;
                        case TUf.RO:
                            return 83;
                        case TUf.GO:
                            return 102;
                        case TUf.AL:
                            return 90;
                        case TUf.TO:
                            return 80;
                        case TUf.RJ:
                            return 117;
                        case TUf.SE:
                            return 77;
                        case TUf.BA:
                            return 86;
                        case TUf.MA:
                            return 94;
                        case TUf.AC:
                            return 120;
                        case TUf.AP:
                            return 47;
                        case TUf.RR:
                            return 36;
                        default:
                            return 0;
                    }

                // This list matches the FCP lists below except for MS, which is 27 here and 88
                // there.
                case Enumerados.TipoICMS.ICMSST: //ICMS ST
                    switch (PegarTUF(guiaRecolhimento.UfFavorecida))
                    {
                        case TUf.AC:
                            return 76;
                        case TUf.AL:
                            return 90;
                        case TUf.GO:
                            return 102;
                        case TUf.MA:
                            return 94;
                        case TUf.MS:
                            return 27;
                        case TUf.PB:
                            return 30;
                        case TUf.RN:
                            return 97;
                        case TUf.RO:
                            return 83;
                        case TUf.RR:
                            return 36;
                        case TUf.SE:
                            return 77;
                        case TUf.TO:
                            return 80;
                        case TUf.BA:
                            return 86;
                        default:
                            return 0;
                    }

                // FCP DIFAL and FCP ST carry identical state-to-code tables.
                case Enumerados.TipoICMS.FCPDIFAL: //FCP DIFAL
                    switch (PegarTUF(guiaRecolhimento.UfFavorecida))
                    {
                        case TUf.AC:
                            return 76;
                        case TUf.AL:
                            return 90;
                        case TUf.GO:
                            return 102;
                        case TUf.MA:
                            return 94;
                        case TUf.MS:
                            return 88;
                        case TUf.PB:
                            return 30;
                        case TUf.RN:
                            return 97;
                        case TUf.RO:
                            return 83;
                        case TUf.RR:
                            return 36;
                        case TUf.SE:
                            return 77;
                        case TUf.TO:
                            return 80;
                        case TUf.BA:
                            return 86;
                        default:
                            return 0;
                    }

                case Enumerados.TipoICMS.FCPST: //FCP ST
                    switch (PegarTUF(guiaRecolhimento.UfFavorecida))
                    {
                        case TUf.AC:
                            return 76;
                        case TUf.AL:
                            return 90;
                        case TUf.GO:
                            return 102;
                        case TUf.MA:
                            return 94;
                        case TUf.MS:
                            return 88;
                        case TUf.PB:
                            return 30;
                        case TUf.RN:
                            return 97;
                        case TUf.RO:
                            return 83;
                        case TUf.RR:
                            return 36;
                        case TUf.SE:
                            return 77;
                        case TUf.TO:
                            return 80;
                        case TUf.BA:
                            return 86;
                        default:
                            return 0;
                    }
            }

            return 0;

        }

        /// <summary>
        /// Months 1 to 11 are mapped one by one; DateTime.Month is always between 1 and 12, so the
        /// default handles only December.
        /// </summary>
        private TMes PegarMesReferencia(DateTime dataReferencia)
        {
            switch (dataReferencia.Month)
            {
                case 1:
                    return TMes.Item01;
                case 2:
                    return TMes.Item02;
                case 3:
                    return TMes.Item03;
                case 4:
                    return TMes.Item04;
                case 5:
                    return TMes.Item05;
                case 6:
                    return TMes.Item06;
                case 7:
                    return TMes.Item07;
                case 8:
                    return TMes.Item08;
                case 9:
                    return TMes.Item09;
                case 10:
                    return TMes.Item10;
                case 11:
                    return TMes.Item11;
                default:
                    return TMes.Item12;
            }
        }

        /// <summary>
        /// Matches exact uppercase two-letter codes. Anything else, including "DF", lowercase,
        /// empty or null, falls to the default and becomes TUf.DF.
        /// </summary>
        private TUf PegarTUF(string uf)
        {
            switch (uf)
            {
                case "AC":
                    return TUf.AC;
                case "AL":
                    return TUf.AL;
                case "AP":
                    return TUf.AP;
                case "AM":
                    return TUf.AM;
                case "BA":
                    return TUf.BA;
                case "CE":
                    return TUf.CE;
                case "ES":
                    return TUf.ES;
                case "GO":
                    return TUf.GO;
                case "MA":
                    return TUf.MA;
                case "MT":
                    return TUf.MT;
                case "MS":
                    return TUf.MS;
                case "MG":
                    return TUf.MG;
                case "PA":
                    return TUf.PA;
                case "PB":
                    return TUf.PB;
                case "PR":
                    return TUf.PR;
                case "PE":
                    return TUf.PE;
                case "PI":
                    return TUf.PI;
                case "RJ":
                    return TUf.RJ;
                case "RN":
                    return TUf.RN;
                case "RS":
                    return TUf.RS;
                case "RO":
                    return TUf.RO;
                case "RR":
                    return TUf.RR;
                case "SC":
                    return TUf.SC;
                case "SP":
                    return TUf.SP;
                case "SE":
                    return TUf.SE;
                case "TO":
                    return TUf.TO;
                default:
                    return TUf.DF;
            }
        }


        /// <summary>
        /// Chooses the origin document type and value by favoured state, and for some states by
        /// receita; type "22" is paired with the NF-e key. Example: PB with receita "100099" gives
        /// "22" and ChaveNFe; any other PB receita gives "24" with the key.
        /// </summary>
        private TLote_GNRETDadosGNREItensGNREItemDocumentoOrigem PegarDocumentoOrigem(Entidades.GuiaRecolhimento guiaRecolhimento)
        {
            TLote_GNRETDadosGNREItensGNREItemDocumentoOrigem doc = new TLote_GNRETDadosGNREItensGNREItemDocumentoOrigem();

            switch (PegarTUF(guiaRecolhimento.UfFavorecida))
            {
                case TUf.MT:
                    doc.tipo = "22"; //22 - NF-e
                    doc.Value = guiaRecolhimento.ChaveNFe;
                    break;

                // For RN only receita "100102" uses type 22; every other receita uses 10, still
                // with the access key as value.
                case TUf.RN:
                    if (guiaRecolhimento.Receita == "100102")
                        doc.tipo = "22";
                    else
                        doc.tipo = "10"; //10 - NFN
                    doc.Value = guiaRecolhimento.ChaveNFe;
                    break;

                case TUf.PB:
                    if (guiaRecolhimento.Receita == "100099")
                        doc.tipo = "22";
                    else
                        doc.tipo = "24";
                    doc.Value = guiaRecolhimento.ChaveNFe;
                    break;

                // For RS, receita "100030" or "100080" sends the note number as type 10; every
                // other receita sends the access key as type 22.
                case TUf.RS:
                    if (guiaRecolhimento.Receita == "100030" || guiaRecolhimento.Receita == "100080")
                    {
                        doc.tipo = "10";
                        doc.Value = guiaRecolhimento.NumeroNota.ToString();
                    }
                    else
                    {
                        doc.tipo = "22";
                        doc.Value = guiaRecolhimento.ChaveNFe;
                    }
                    break;

                case TUf.AM:
                    doc.tipo = "22";
                    doc.Value = guiaRecolhimento.ChaveNFe;
                    break;

                case TUf.SC:
                    if (guiaRecolhimento.Receita == "100080")
                        doc.tipo = "22";
                    else
                        doc.tipo = "24";
                    doc.Value = guiaRecolhimento.ChaveNFe;
                    break;

                case TUf.PE:
                    if (guiaRecolhimento.Receita == "100099")
                        doc.tipo = "22";
                    else
                        doc.tipo = "24";
                    doc.Value = guiaRecolhimento.ChaveNFe;
                    break;

                case TUf.RJ:
                    doc.tipo = "24";
                    doc.Value = guiaRecolhimento.ChaveNFe;
                    break;

                // Every state not listed above lands here, including DF from unrecognized codes,
                // and sends the note number instead of the access key.
                default: //'TUf.ES', 'TUf.MG', 'TUf.PR'
                    doc.tipo = "10"; //10 - NFN
                    doc.Value = guiaRecolhimento.NumeroNota.ToString();
                    break;
            }

            return doc;
        }
        
        /// <summary>
        /// Writes the value and its element name into the same slot and advances the shared index.
        /// Once six slots are filled, another call throws IndexOutOfRangeException.
        /// </summary>
        private void AdicionarElemento(ref TLote_GNRETDadosGNRE guia, object elemento, ItemsChoiceType tipoElemento, ref int indice)
        {
            guia.Items[indice] = elemento;
            guia.ItemsElementName[indice] = tipoElemento;
            indice++;
        }
    }
}
