/*
 * Exercises the registry lookup in ConsultarCadastro from both sides. The request is built through
 * the private GerarXml, wrapped by CriarEnvelopeConsultaCadastro and passed to an internal schema
 * validator. A canned retConsCad answer is fed to the private ProcessarRetorno. Private and
 * internal members are reached by reflection, so renaming them breaks these tests at run time, not
 * at compile time. The last two tests call the public Consultar and show that an unsupported state
 * or a malformed CNPJ comes back as status 5 in the result rather than as an exception.
 */
using System.Reflection;
using System.Xml;
using Evvavex.ClienteInfo.ConsultaCadastro.Sefaz;
using Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.Entidade;
using Xunit;

namespace Evvavex.ClienteInfo.Tests
{
    public class ConsultarCadastroTests
    {
        /// <summary>
        /// Namespace URI of the fiscal elements. The two-argument GetElementsByTagName calls match
        /// on it, so ConsCad, UF and CNPJ must sit in this namespace to be found.
        /// </summary>
        private const string Nfe = "http://www.portalfiscal.inf.br/nfe";

        /// <summary>
        /// Invokes a non-public instance method by name with one argument. A wrong name makes
        /// GetMethod return null and the call fail, and any exception thrown inside arrives wrapped
        /// in TargetInvocationException.
        /// </summary>
        private static object Chamar(ConsultarCadastro consulta, string metodo, object argumento)
        {
            return typeof(ConsultarCadastro).GetMethod(metodo, BindingFlags.NonPublic | BindingFlags.Instance)
                                            .Invoke(consulta, new[] { argumento });
        }

        /// <summary>
        /// The request that Consultar sends: ConsCad in nfeDadosMsg, the IBGE code of the state in
        /// cUF, and it passes the schema check made before sending.
        /// </summary>
        [Fact]
        public void PedidoPorCnpjNoEnvelope()
        {
            var consulta = new ConsultarCadastro();
            var pedido = new CadastroConsulta { SiglaUF = "SP", TpConsulta = CadastroConsulta.TipoConsulta.Cnpj, Cnpj = "61099008000141" };

            var xml = (XmlDocument)Chamar(consulta, "GerarXml", pedido);
            // The state code passed is the integer value of the EstadoBrasileiro enum; for SP the
            // assertion below requires it to be 35.
            var envelope = consulta.CriarEnvelopeConsultaCadastro(xml, (int)pedido.EstadoBrasileiro);

            // The one-argument overload matches the qualified name, so cUF is found only if it
            // carries no prefix.
            Assert.Equal("35", envelope.GetElementsByTagName("cUF")[0].InnerText);
            var consCad = envelope.GetElementsByTagName("ConsCad", Nfe);
            Assert.Equal(1, consCad.Count);
            // LocalName ignores any prefix the envelope gives nfeDadosMsg.
            Assert.Equal("nfeDadosMsg", consCad[0].ParentNode.LocalName);
            Assert.Equal("2.00", ((XmlElement)consCad[0]).GetAttribute("versao"));
            Assert.Equal("SP", envelope.GetElementsByTagName("UF", Nfe)[0].InnerText);
            Assert.Equal("61099008000141", envelope.GetElementsByTagName("CNPJ", Nfe)[0].InnerText);

            // No assertion follows: the test fails only if the validator, reached by reflection on
            // an internal type, throws for this envelope.
            typeof(ConsultarCadastro).Assembly.GetType("Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.UtilSefaz.ValidarXmlHelper")
                .GetMethod("ValidarXMLConsultaCadastro").Invoke(null, new object[] { envelope });
        }

        /// <summary>The answer's first infCad fills the contributor; the SP IE gets its leading zeros back.</summary>
        [Fact]
        public void RetornoLidoDoInfCad()
        {
            var retorno = new XmlDocument();
            // The infCons CNPJ has 14 digits while the infCad one has 13 and the IE has 8, so the
            // assertions below show which block is read and how short values are padded.
            retorno.LoadXml("<retConsCad xmlns='" + Nfe + "' versao='2.00'><infCons><verAplic>SP</verAplic><cStat>111</cStat>" +
                "<xMotivo>Consulta cadastro com uma ocorrencia</xMotivo><UF>SP</UF><CNPJ>61099008000141</CNPJ>" +
                "<infCad><IE>12345678</IE><CNPJ>1099008000141</CNPJ><UF>SP</UF><cSit>1</cSit><indCredNFe>1</indCredNFe>" +
                "<indCredCTe>4</indCredCTe><xNome>EMPRESA TESTE LTDA</xNome><xRegApur>NORMAL</xRegApur><CNAE>4711302</CNAE>" +
                "<dIniAtiv>2001-02-03</dIniAtiv><ender><xLgr>RUA UM</xLgr><nro>10</nro><xBairro>CENTRO</xBairro>" +
                "<cMun>3550308</cMun><xMun>SAO PAULO</xMun><CEP>01001000</CEP></ender></infCad></infCons></retConsCad>");

            var cadastro = (CadastroContribuinte)Chamar(new ConsultarCadastro(), "ProcessarRetorno", retorno);

            Assert.Equal(111, cadastro.cStatus);
            // 1099008000141 comes from infCad and is left-padded with one zero to 14 digits, not
            // taken from infCons.
            Assert.Equal("01099008000141", cadastro.Cnpj);
            // The 8-digit IE 12345678 gains four leading zeros to reach 12 digits.
            Assert.Equal("000012345678", cadastro.Ie);
            Assert.Equal("EMPRESA TESTE LTDA", cadastro.RazaoSocial);
            Assert.Equal(1, cadastro.CodSituacao);
            Assert.Equal(4, cadastro.IndCredCTe);
            Assert.Equal("3550308", cadastro.CodMunicipio);
            Assert.Equal(2001, cadastro.DataIniAtividade.Value.Year);
        }

        /// <summary>PI has no service: Consultar does not throw, it answers status 5.</summary>
        [Fact]
        public void EstadoSemServicoDaStatus5()
        {
            // The second argument is null; the result is inspected, so no exception may escape.
            var cadastro = new ConsultarCadastro().Consultar(
                new CadastroConsulta { SiglaUF = "PI", TpConsulta = CadastroConsulta.TipoConsulta.Cpf, Cpf = "12345678909" }, null);

            Assert.Equal(5, cadastro.cStatus);
        }

        /// <summary>A malformed key fails the schema check before anything is sent: status 5 with the field named.</summary>
        [Fact]
        public void CnpjInvalidoRecusadoAntesDoEnvio()
        {
            var cadastro = new ConsultarCadastro().Consultar(
                new CadastroConsulta { SiglaUF = "SP", TpConsulta = CadastroConsulta.TipoConsulta.Cnpj, Cnpj = "123" }, null);

            // The 3-digit CNPJ fails validation, and the reason text names the field.
            Assert.Equal(5, cadastro.cStatus);
            Assert.Contains("CNPJ", cadastro.xMotivo);
        }
    }
}
