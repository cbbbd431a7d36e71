/*
 * Builds a pre-posting list (PLP) XML string from an Entidades.PreListagemPostagem, checks it
 * against an embedded XSD, and returns the text. MontaXMLPLP fills a correioslog object graph with
 * one plp, one remetente and one objeto_postal per source object, then serializes it.
 * AjustaCamposXML rewrites the serialized text: namespace attributes, the encoding declaration,
 * CDATA around address fields, and padding of tipo_objeto. Validar then re-reads the adjusted
 * document through a schema-validating reader. Adjustment must come before validation, so the
 * schema checks the same text that is returned. Every failure reaches the caller as an Exception
 * whose message is in Portuguese.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Xml;

using Jalritor.Integracoes.Sigep.Entidades;
using Jalritor.Integracoes.Sigep.Schemas;

using Evvavex.Util;
using Evvavex.Serialization.Xml;

namespace Jalritor.Integracoes.Sigep
{
    /// <summary>
    /// Holds no state, so every call works only on its arguments and the XmlDocument it builds.
    /// </summary>
    public class PreListagemPostagem
    {
        /// <summary>
        /// Maps one PLP and its objects onto the serializable schema types, one objeto_postal per
        /// entry in listObjetoPreListagemPostagem. servicosXServicosAdicionais is searched only for
        /// objects with a declared value, to pick their declared-value service code. Any validation
        /// or range failure throws, and no partial XML is returned.
        /// </summary>
        public string MontaXMLPLP(Entidades.PreListagemPostagem preListagemPostagem, List<ServicoXServicosAdicionais> servicosXServicosAdicionais) 
        {
            // The catch only rethrows, so exceptions from any step reach the caller with their
            // original stack.
            try
            {
                correioslog correioslog = new correioslog();
                correioslog.tipo_arquivo = tipo_arquivo.Postagem;
                correioslog.versao_arquivo = ConversorHelper.Decimal("2,3");

                // PadLeft brings the card number up to 10 characters with leading zeros, for
                // example "12345" becomes "0000012345". Longer values are left as they are.
                plp plp = new plp() { id_plp = string.Empty, valor_global = string.Empty, mcu_unidade_postagem = string.Empty, nome_unidade_postagem = string.Empty, cartao_postagem = preListagemPostagem.NumeroCartaoPostagem.PadLeft(10, '0') };
                correioslog.plp = plp;

                var _email = TextoHelper.Substring(preListagemPostagem.EmailEmpresa.Split(';').First(), 0, 50);

                correioslog.remetente = new remetente()
                {
                    numero_contrato = preListagemPostagem.NumeroContrato,
                    numero_diretoria = Convert.ToSByte(preListagemPostagem.NumeroDiretoria),
                    codigo_administrativo = preListagemPostagem.CodigoAdministrativo,
                    nome_remetente = TextoHelper.Substring(preListagemPostagem.RazaoSocialEmpresa, 0, 50),
                    logradouro_remetente = TextoHelper.Substring(preListagemPostagem.EnderecoEmpresa, 0, 50),
                    numero_remetente = TextoHelper.Substring(preListagemPostagem.NumeroEnderecoEmpresa, 0, 5),
                    complemento_remetente = string.Empty,
                    bairro_remetente = TextoHelper.Substring(preListagemPostagem.BairroEmpresa, 0, 30),
                    cep_remetente = TextoHelper.SomenteNumeros(preListagemPostagem.CEPEmpresa),
                    cidade_remetente = TextoHelper.Substring(preListagemPostagem.CidadeEmpresa, 0, 30),
                    uf_remetente = EnumHelper.RetornaEnum<uf_remetente>(preListagemPostagem.UFEmpresa),
                    celular_remetente = string.Empty,
                    telefone_remetente = string.Empty,
                    fax_remetente = string.Empty,
                    email_remetente = ValidacoesHelper.ValidaEmail(_email) ? _email : string.Empty, 
                    cpf_cnpj_remetente = "",
                    ciencia_conteudo_proibido = "S"
                };
                correioslog.forma_pagamento = string.Empty;

                objeto_postal _objetoPostal;
                List<objeto_postal> listObjetoPostal = new List<objeto_postal>();

                // This initial list is replaced at the start of every loop pass.
                List<Int16> listCodigoServicoAdicional = new List<Int16>();

                string _email_dest = string.Empty;

                foreach (ObjetoPreListagemPostagem obj in preListagemPostagem.listObjetoPreListagemPostagem) 
                {
                    // A fresh list for each object keeps one object's additional service codes
                    // from carrying over to the next.
                    listCodigoServicoAdicional = new List<short>();

                    // The check runs before the current object is added, so 1000 objects pass and
                    // the 1001st throws. The whole PLP is rejected rather than cut short.
                    if (listObjetoPostal.Count >= 1000)
                        throw new Exception(@"O limite de 1000 objetos por PLP foi atingido. Desmarque alguns objetos e clique novamente no botão ""Gerar PLP"".");

                    _objetoPostal = new objeto_postal();
                    _objetoPostal.numero_etiqueta = obj.NumeroEtiqueta;

                    _objetoPostal.codigo_servico_postagem = obj.CodigoServicoPostagem;

                    _objetoPostal.cubagem = obj.Cubagem;

                    _objetoPostal.peso = obj.Peso.ToString();

                    _objetoPostal.codigo_objeto_cliente = string.Empty;
                    _objetoPostal.sscc = string.Empty;
                    _objetoPostal.rt1 = string.Empty;
                    _objetoPostal.rt2 = string.Empty;
                    _objetoPostal.restricao_anac = string.Empty;
                    _objetoPostal.data_postagem_sara = string.Empty;
                    _objetoPostal.numero_comprovante_postagem = string.Empty;
                    _objetoPostal.valor_cobrado = string.Empty;
                    _objetoPostal.status_processamento = Convert.ToSByte(0);

                    // Same rule as the sender address: only the first semicolon-separated address
                    // is kept, and an invalid one becomes an empty string below.
                    _email_dest = TextoHelper.Substring(obj.EmailCliente.Split(';').First(), 0, 50);

                    _objetoPostal.destinatario = new destinatario() 
                    { 
                        nome_destinatario =  TextoHelper.Substring(obj.DescricaoCliente,0,50),
                        telefone_destinatario = string.Empty, 
                        celular_destinatario = string.Empty,
                        email_destinatario = ValidacoesHelper.ValidaEmail(_email_dest) ? _email_dest : string.Empty,
                        logradouro_destinatario = TextoHelper.Substring(obj.EnderecoCliente, 0, 50),
                        complemento_destinatario = TextoHelper.Substring(obj.ComplementoEnderecoCliente, 0, 30),
                        numero_end_destinatario = TextoHelper.Substring(obj.NumeroEnderecoCliente, 0, 5),
                        cpf_cnpj_destinatario = "" 
                    };
                    // valor_a_cobrar is written only for positive amounts. Zero or negative values
                    // produce an empty string instead of "0".
                    _objetoPostal.nacional = new nacional() 
                    { 
                        bairro_destinatario = TextoHelper.Substring(obj.BairroCliente, 0, 30),
                        cidade_destinatario = TextoHelper.Substring(obj.CidadeCliente,0,30),
                        uf_destinatario = EnumHelper.RetornaEnum<uf_destinatario>(obj.UFCliente),
                        cep_destinatario = TextoHelper.SomenteNumeros(obj.CEPCliente),

                        numero_nota_fiscal = obj.NumeroNota.ToString(),
                        codigo_usuario_postal = string.Empty,
                        centro_custo_cliente = string.Empty,
                        serie_nota_fiscal = string.Empty,
                        valor_nota_fiscal = string.Empty,
                        natureza_nota_fiscal = string.Empty,
                        descricao_objeto = string.Empty,
                        valor_a_cobrar = obj.ValorACobrar > 0 ? obj.ValorACobrar.ToString() : string.Empty
                    };

                    // Code 025 is added to every object unconditionally, so each objeto_postal
                    // carries at least one additional service code.
                    listCodigoServicoAdicional.Add(ConversorHelper.Short("025"));

                    if (obj.AvisoRecebimento)
                        listCodigoServicoAdicional.Add(ConversorHelper.Short("001"));

                    if (obj.MaoPropria)
                        listCodigoServicoAdicional.Add(ConversorHelper.Short("002"));

                    // Only a positive declared value adds a declared-value code. A zero value
                    // skips both this block and the range checks below.
                    if (obj.ValorDeclarado > 0)
                    {
                        // This finds the first mapping for the object's service whose sigla
                        // contains "VD". When there is no match, FirstOrDefault gives null,
                        // IsNullOrWhiteSpace catches it, and 019 is used as the fallback.
                        var codigoValorDeclarado = servicosXServicosAdicionais.Where(x => x.CodServicos == obj.CodigoServicoPostagem && x.SiglaServicosAdicionais.Contains("VD")).Select(x => x.IDServicosAdicionais).FirstOrDefault();
                        if (!string.IsNullOrWhiteSpace(codigoValorDeclarado))
                            listCodigoServicoAdicional.Add(ConversorHelper.Short(codigoValorDeclarado));
                        else
                            listCodigoServicoAdicional.Add(ConversorHelper.Short("019"));
                    }

                    // The range is chosen by which code is in the list. With 019 the value must be
                    // from 18.5 to 10000 inclusive, so 15 throws and 18.5 passes. Code 064 can
                    // only come from the lookup above; with it the limit is 3000. Any other
                    // looked-up code gets no range check.
                    if (listCodigoServicoAdicional.Contains(ConversorHelper.Short("019")))
                    {
                        if (obj.ValorDeclarado < ConversorHelper.Decimal(18.5) || obj.ValorDeclarado > ConversorHelper.Decimal(10000))
                            throw new Exception(string.Format("Valor Declarado Nacional Premium e Expresso deve estar entre R$ 18,50 e R$ 10.000,00. Altere o valor declarado do objeto {0} e gere a PLP novamente.", obj.NumeroEtiqueta));
                    }

                    else if (listCodigoServicoAdicional.Contains(ConversorHelper.Short("064")))
                    {
                        if (obj.ValorDeclarado < ConversorHelper.Decimal(18.5) || obj.ValorDeclarado > ConversorHelper.Decimal(3000))
                            throw new Exception(string.Format("Valor Declarado Nacional Standard deve estar entre R$ 18,50 e R$ 3.000,00. Altere o valor declarado do objeto {0} e gere a PLP novamente.", obj.NumeroEtiqueta));
                    }

                    // The array keeps insertion order: 025, then 001, 002 and the declared-value
                    // code when their conditions hold. valor_declarado is empty unless the value
                    // is positive.
                    _objetoPostal.servico_adicional = new servico_adicional() 
                    { 
                        codigo_servico_adicional = listCodigoServicoAdicional.ToArray(), 
                        valor_declarado = obj.ValorDeclarado > 0 ? obj.ValorDeclarado.ToString() : string.Empty
                    };

                    // tipo_objeto is stored as a number here. AjustaCamposXML later prefixes its
                    // serialized text with "00".
                    _objetoPostal.dimensao_objeto = new dimensao_objeto() 
                    { 
                        tipo_objeto = ConversorHelper.Short(obj.TipoObjeto), 
                        dimensao_altura = obj.AlturaObjeto.ToString(),
                        dimensao_largura = obj.LarguraObjeto.ToString(),
                        dimensao_comprimento = obj.ComprimentoObjeto.ToString(),
                        dimensao_diametro = obj.DiametroObjeto.ToString()
                    };
    
                    listObjetoPostal.Add(_objetoPostal);
                }

                correioslog.objeto_postal = listObjetoPostal.ToArray();

                // The empty document created here is discarded; Serialize supplies the one
                // actually used.
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc = correioslog.Serialize<correioslog>();

                AjustaCamposXML(xmlDoc);
                
                XmlReaderSettings xmlReaderSettings = new XmlReaderSettings();
                // The schema text comes from an embedded resource string. It is compiled once here
                // and then used by Validar's reader.
                xmlReaderSettings.Schemas.Add(null, XmlReader.Create(new StringReader(Rec_XSD_SIGEP.SIGEPWEB_VALIDADOR_XML_V2)));
                xmlReaderSettings.Schemas.Compile();

                Validar(xmlDoc, xmlReaderSettings);

                // The returned text comes from the adjusted document. Validar reloads into its own
                // local instance, so xmlDoc here still holds the adjusted content.
                var _xml = xmlDoc.InnerXml;
                return _xml;
            }
            catch (Exception) { throw; }
        }

        /// <summary>
        /// Each assignment to InnerXml reparses the whole document. The three Replace calls change
        /// only exact text matches; anything written differently is left as it is. After these
        /// calls, elements are looked up by tag name anywhere in the document.
        /// </summary>
        public void AjustaCamposXML(XmlDocument xml) 
        {
            //Remove os atributos indesejados da tag correioslog
            xml.InnerXml = xml.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
            xml.InnerXml = xml.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
            // This swaps the UTF-8 declaration for an ISO-8859-1 one, but only when the text holds
            // exactly this declaration.
            xml.InnerXml = xml.InnerXml.Replace(@"<?xml version=""1.0"" encoding=""utf-8""?>", @"<?xml version=""1.0"" encoding=""ISO-8859-1"" ?>");

            #region ...Remetente...

            // InnerText returns the unescaped value. Writing it back inside CDATA makes characters
            // such as & and < appear literally instead of as entities. The null checks skip
            // elements the serializer did not emit.
            foreach (XmlNode xn in xml.GetElementsByTagName("remetente"))
            {
                if(xn["nome_remetente"] != null)
                    xn["nome_remetente"].InnerXml = "<![CDATA[" + xn["nome_remetente"].InnerText + "]]>"; 

                if(xn["logradouro_remetente"] != null)
                    xn["logradouro_remetente"].InnerXml = "<![CDATA[" + xn["logradouro_remetente"].InnerText + "]]>";

                if(xn["numero_remetente"] != null)
                    xn["numero_remetente"].InnerXml = "<![CDATA[" + xn["numero_remetente"].InnerText + "]]>";

                if(xn["complemento_remetente"] != null)
                    xn["complemento_remetente"].InnerXml = "<![CDATA[" + xn["complemento_remetente"].InnerText + "]]>";

                if(xn["bairro_remetente"] != null)
                    xn["bairro_remetente"].InnerXml = "<![CDATA[" + xn["bairro_remetente"].InnerText + "]]>";

                if(xn["cep_remetente"] != null)
                    xn["cep_remetente"].InnerXml = "<![CDATA[" + xn["cep_remetente"].InnerText + "]]>";

                if(xn["cidade_remetente"] != null)
                    xn["cidade_remetente"].InnerXml = "<![CDATA[" + xn["cidade_remetente"].InnerText + "]]>";

                if(xn["email_remetente"] != null)
                    xn["email_remetente"].InnerXml = "<![CDATA[" + xn["email_remetente"].InnerText + "]]>";
            }

            #endregion

            #region ...Destinatario...

            // Same CDATA wrapping, applied to the recipient name and street fields of every
            // destinatario element.
            foreach (XmlNode destinatario in xml.GetElementsByTagName("destinatario"))
            {
                if(destinatario["nome_destinatario"] != null)
                    destinatario["nome_destinatario"].InnerXml = "<![CDATA[" + destinatario["nome_destinatario"].InnerText + "]]>"; 

                if(destinatario["logradouro_destinatario"] != null)
                    destinatario["logradouro_destinatario"].InnerXml = "<![CDATA[" + destinatario["logradouro_destinatario"].InnerText + "]]>";

                if(destinatario["complemento_destinatario"] != null)
                    destinatario["complemento_destinatario"].InnerXml = "<![CDATA[" + destinatario["complemento_destinatario"].InnerText + "]]>";

                if(destinatario["numero_end_destinatario"] != null)
                    destinatario["numero_end_destinatario"].InnerXml = "<![CDATA[" + destinatario["numero_end_destinatario"].InnerText + "]]>";
            }

            #endregion

            #region ...Nacional...

            // City, district and postal code live under nacional rather than destinatario, so they
            // are wrapped in a separate pass.
            foreach (XmlNode nacional in xml.GetElementsByTagName("nacional"))
            {
                if(nacional["bairro_destinatario"] != null)
                    nacional["bairro_destinatario"].InnerXml = "<![CDATA[" + nacional["bairro_destinatario"].InnerText + "]]>";

                if(nacional["cidade_destinatario"] != null)
                    nacional["cidade_destinatario"].InnerXml = "<![CDATA[" + nacional["cidade_destinatario"].InnerText + "]]>";

                if(nacional["cep_destinatario"] != null)
                    nacional["cep_destinatario"].InnerXml = "<![CDATA[" + nacional["cep_destinatario"].InnerText + "]]>";
            }

            #endregion

            #region ...Dimensao Objeto...

            foreach (XmlNode dimensao_objeto in xml.GetElementsByTagName("dimensao_objeto"))
            {
                // Prefixing the serialized number pads it, so a tipo_objeto of 2 becomes "002".
                // Values with more digits get the same two zeros.
                if (dimensao_objeto["tipo_objeto"] != null)
                    dimensao_objeto["tipo_objeto"].InnerXml = "00" + dimensao_objeto["tipo_objeto"].InnerXml;
            }

            #endregion
        }

        /// <summary>
        /// Saves the document to memory and loads it again through a schema-validating reader.
        /// Loading is what triggers validation. The reloaded document is discarded; only the check
        /// matters.
        /// </summary>
        static void Validar(XmlDocument xmlDoc, XmlReaderSettings settings) 
        {
            // This is set on the caller's document before Save, so whitespace nodes are kept both
            // in the saved bytes and in the text MontaXMLPLP returns.
            xmlDoc.PreserveWhitespace = true;

            MemoryStream m = new MemoryStream();

            // The resolver uses the process's default credentials when the reader resolves any
            // external references during validation.
            XmlUrlResolver xslt = new XmlUrlResolver();
            xslt.Credentials = CredentialCache.DefaultCredentials;
            settings.XmlResolver = xslt;
            // With schema validation and no ValidationEventHandler attached, the first schema
            // error is thrown from Load rather than reported as a warning.
            settings.ValidationType = ValidationType.Schema;

            try 
            {
                xmlDoc.Save(m);
                m.Flush();

                // The stream is rewound after Save; otherwise the reader would start at the end
                // and find no content.
                m.Position = 0;

                var reader = XmlReader.Create(m, settings);
                xmlDoc = new XmlDocument();
                xmlDoc.Load(reader);
            }
            catch (Exception _e) { throw new Exception(string.Format("Ocorreu um erro na validação do XML da PLP. {0}", _e.Message)); }
            finally 
            {
                // The memory stream is released whether validation succeeds or throws.
                if (m != null) { m.Close(); m.Dispose(); }
            }
        }
    }
}
