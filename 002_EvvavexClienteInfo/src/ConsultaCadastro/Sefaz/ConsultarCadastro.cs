/*
 * Queries a contributor's registration with a state tax web service and maps the reply into a
 * CadastroContribuinte. Consultar runs the steps in order: it picks the endpoint from
 * EstadoBrasileiro, builds the query body with GerarXml, wraps it in the SOAP template with
 * CriarEnvelopeConsultaCadastro, validates the envelope against the schemas, sends it through
 * Transmissao with the caller's certificate, and reads the answer in ProcessarRetorno. A failure
 * at any step is returned as a status and message on the result instead of being thrown.
 */
using Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.Entidade;
using Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.Schemas.leiauteConsultaCadastro_v2_00;
using Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.UtilSefaz;
using System;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Evvavex.ClienteInfo.ConsultaCadastro.Sefaz
{
    public class ConsultarCadastro
    {
        /// <summary>
        /// The state comes from two separate fields of the request. EstadoBrasileiro chooses the
        /// URL and fills cUF in the envelope, while SiglaUF fills the UF inside the query body.
        /// </summary>
        public CadastroContribuinte Consultar(CadastroConsulta cadastroConsulta, X509Certificate2 certificado)
        {
            var cadastroRetorno = new CadastroContribuinte();
            try
            {
                var urlWS = new WebServiceUrl().DefineURLConsultaCadastro(cadastroConsulta.EstadoBrasileiro);

                var xmlConsulta = GerarXml(cadastroConsulta);
                var xmlSoapEnvelope = CriarEnvelopeConsultaCadastro(xmlConsulta, (int)cadastroConsulta.EstadoBrasileiro);
                ValidarXmlHelper.ValidarXMLConsultaCadastro(xmlSoapEnvelope);
                var resultado = new Transmissao()
                                    .TransmitirSefaz(
                                        xmlSoapEnvelope,
                                        certificado,
                                        urlWS,
                                        null
                                    );
                cadastroRetorno = ProcessarRetorno(resultado);
            }
            catch (Exception ex)
            {
                // Exceptions from any step in the try are not rethrown. If ProcessarRetorno throws
                // partway, its partial object is lost, so the result is always the empty instance
                // created above, carrying cStatus 5 and the exception text, such as a schema error
                // or an HTTP error body.
                cadastroRetorno.cStatus = 5;
                cadastroRetorno.xMotivo = ex.Message;
            }
            return cadastroRetorno;
        }

        private XmlDocument GerarXml(CadastroConsulta cadastroConsulta)
        {
            // The version and service name are fixed. The UF is parsed by enum name from SiglaUF,
            // so a sigla that is not a TUfCons member name makes Enum.Parse throw, and Consultar
            // reports that exception.
            var xmlDados = new TConsCad
            {
                versao = "2.00",
                infCons = new TConsCadInfCons
                {
                    xServ = "CONS-CAD",
                    UF = (TUfCons)Enum.Parse(typeof(TUfCons), cadastroConsulta.SiglaUF)
                }
            };

            // Only one identifier is sent, chosen by TpConsulta. A value outside these three cases
            // leaves Item and ItemElementName unset.
            switch (cadastroConsulta.TpConsulta)
            {
                case CadastroConsulta.TipoConsulta.IE:
                    xmlDados.infCons.ItemElementName = ItemChoiceType.IE;
                    xmlDados.infCons.Item = cadastroConsulta.Ie;
                    break;
                case CadastroConsulta.TipoConsulta.CNPJ:
                    xmlDados.infCons.ItemElementName = ItemChoiceType.CNPJ;
                    xmlDados.infCons.Item = cadastroConsulta.Cnpj;
                    break;
                case CadastroConsulta.TipoConsulta.CPF:
                    xmlDados.infCons.ItemElementName = ItemChoiceType.CPF;
                    xmlDados.infCons.Item = cadastroConsulta.Cpf;
                    break;
            }
            var xml = SerializacaoHelper.Serializar(xmlDados);
            if (string.IsNullOrEmpty(xml.InnerXml))
                throw new Exception("Não foi possível gerar o xml.");
            return xml;
        }

        /// <summary>
        /// Fills a fresh copy of the SOAP template. cUF gets the numeric IBGE code of the state (35
        /// for SP), versaoDados gets the same version as the body, and nfeDadosMsg receives the
        /// query markup. The first match of each element is used without a null check, so the
        /// template must contain all three.
        /// </summary>
        public XmlDocument CriarEnvelopeConsultaCadastro(XmlDocument xml, int codUF)
        {
            if (SOAP_Envelopes.SOAP_ConsultaCadastro.Length == 0)
                throw new Exception("O envelope SOAP da Consulta ao Cadastro da Sefaz não foi localizado");

            var xmlRetorno = new XmlDocument();
            xmlRetorno.LoadXml(SOAP_Envelopes.SOAP_ConsultaCadastro);

            XmlNode nodecUF = xmlRetorno.GetElementsByTagName("cUF")[0];
            nodecUF.InnerText = codUF.ToString();

            XmlNode nodeVersao = xmlRetorno.GetElementsByTagName("versaoDados")[0];
            nodeVersao.InnerText = "2.00";

            XmlNode nodeConsulta = xmlRetorno.GetElementsByTagName("nfeDadosMsg")[0];
            // The serialized document's first child is removed before its markup is copied, so an
            // XML declaration in that position does not land inside nfeDadosMsg. This changes the
            // document passed in.
            xml.RemoveChild(xml.FirstChild);
            nodeConsulta.InnerXml = xml.InnerXml;

            return xmlRetorno;
        }

        /// <summary>
        /// Reads only the first cStat, xMotivo and infCad elements anywhere in the reply. A missing
        /// or non-numeric cStat leaves cStatus at 0, and registration fields are filled only for
        /// 111 or 112.
        /// </summary>
        private CadastroContribuinte ProcessarRetorno(XmlDocument xmlRetorno)
        {
            var cadastroContribuinte = new CadastroContribuinte();
            int cStat = 0;
            string strCStat = string.Empty;

            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
            {
                strCStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;
                int.TryParse(strCStat, out cStat);
            }

            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                cadastroContribuinte.xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            cadastroContribuinte.cStatus = cStat;

            // Processa as informações se o cStat for 111 ou 112
            if (cStat == 111 || cStat == 112)
            {
                var infCadList = xmlRetorno.GetElementsByTagName("infCad");
                if (infCadList.Count == 0)
                    return cadastroContribuinte;

                // infCad[name] gives the first direct child element with that name, or null.
                // Absent optional fields therefore stay null, or 0 for the integer ones.
                var infCad = infCadList[0];
                // Numbers are left-padded with zeros and never truncated. For example, a CNPJ
                // returned with 13 digits, 1234567000190, becomes 01234567000190.
                cadastroContribuinte.Cnpj = GetPaddedValue(infCad["CNPJ"], 14);
                cadastroContribuinte.Cpf = GetPaddedValue(infCad["CPF"], 11);
                cadastroContribuinte.SiglaUF = infCad["UF"]?.InnerText;

                if (infCad["IE"] != null)
                {
                    // The IE width depends on the state: 12 for SP, 9 for BA and SC, 10 for RS,
                    // and other states keep the IE as sent. A BA IE of 12345678 becomes 012345678.
                    // Enum.Parse throws when UF is missing or not a member name.
                    switch ((Enumerados.EstadosBrasileiros_IBGE)Enum.Parse(typeof(Enumerados.EstadosBrasileiros_IBGE), cadastroContribuinte.SiglaUF))
                    {
                        case Enumerados.EstadosBrasileiros_IBGE.SP:
                            cadastroContribuinte.Ie = GetPaddedValue(infCad["IE"], 12);
                            break;
                        case Enumerados.EstadosBrasileiros_IBGE.BA:
                        case Enumerados.EstadosBrasileiros_IBGE.SC:
                            cadastroContribuinte.Ie = GetPaddedValue(infCad["IE"], 9);
                            break;
                        case Enumerados.EstadosBrasileiros_IBGE.RS:
                            cadastroContribuinte.Ie = GetPaddedValue(infCad["IE"], 10);
                            break;
                        default:
                            cadastroContribuinte.Ie = infCad["IE"].InnerText;
                            break;
                    }
                }

                // A missing or non-numeric value becomes 0, so 0 cannot be told apart from an
                // absent element.
                cadastroContribuinte.CodSituacao = GetIntValue(infCad["cSit"]);
                cadastroContribuinte.IndCredNFe = GetIntValue(infCad["indCredNFe"]);
                cadastroContribuinte.IndCredCTe = GetIntValue(infCad["indCredCTe"]);
                cadastroContribuinte.RazaoSocial = infCad["xNome"]?.InnerText;
                cadastroContribuinte.NomeFantasia = infCad["xFant"]?.InnerText;
                cadastroContribuinte.RegimeApuracao = infCad["xRegApur"]?.InnerText;
                cadastroContribuinte.Cnae = infCad["CNAE"]?.InnerText;
                // DateTime.TryParse uses the current culture. An absent or unparseable date
                // becomes null.
                cadastroContribuinte.DataIniAtividade = GetDateTimeValue(infCad["dIniAtiv"]);
                cadastroContribuinte.DataUltSituacao = GetDateTimeValue(infCad["dUltSit"]);
                cadastroContribuinte.DataBaixa = GetDateTimeValue(infCad["dBaixa"]);
                cadastroContribuinte.IeUnica = infCad["IEUnica"]?.InnerText;
                cadastroContribuinte.IeAtual = infCad["IEAtual"]?.InnerText;

                var ender = infCad["ender"];
                if (ender != null)
                {
                    cadastroContribuinte.Logradouro = ender["xLgr"]?.InnerText;
                    cadastroContribuinte.Numero = ender["nro"]?.InnerText;
                    cadastroContribuinte.Complemento = ender["xCpl"]?.InnerText;
                    cadastroContribuinte.Bairro = ender["xBairro"]?.InnerText;
                    cadastroContribuinte.CodMunicipio = ender["cMun"]?.InnerText;
                    cadastroContribuinte.NomeMunicipio = ender["xMun"]?.InnerText;
                    cadastroContribuinte.Cep = ender["CEP"]?.InnerText;
                }
            }

            return cadastroContribuinte;
        }

        private string GetPaddedValue(XmlNode node, int length, char paddingChar = '0') =>
            node?.InnerText.PadLeft(length, paddingChar);

        private int GetIntValue(XmlNode node)
        {
            int.TryParse(node?.InnerText, out int value);
            return value;
        }

        private DateTime? GetDateTimeValue(XmlNode node)
        {
            if (DateTime.TryParse(node?.InnerText, out DateTime value))
                return value;
            return null;
        }
    }
}
