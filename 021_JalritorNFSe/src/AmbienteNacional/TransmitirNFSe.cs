/*
 * Turns a CAD_NFSe into a signed DPS and sends it, passing the API's answer to
 * ConsultarNFSe.ProcessaRetorno. Transmitir_NFSe runs the steps in a fixed order. GerarDPS maps
 * the invoice fields onto the serializable layout types. The serializer writes the result to a
 * file in the batch folder. That file is loaded again with whitespace preserved, its infDPS is
 * signed, and it is saved, validated and posted. The private helpers reduce documents to digits,
 * format money and map the tax codes GerarDPS needs.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.AmbienteNacional.Serializacao.NFSeNacional.cs;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.AmbienteNacional
{
    /// <summary>
    /// Issues the NFS-e at the national API: the invoice becomes a DPS (provider, taker, service
    /// and values), written to the batch folder the way the cancellation writes its event, its
    /// infDPS signed by Id, checked against the schemas and sent through Transmissao.EnviarDPS.
    /// The API answers at once with the NFS-e or its errors, read like a query's answer.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        /// <summary>
        /// Serves both as the namespace of the DPS root and as the default, prefix-less namespace
        /// given to the serializer, so the two stay equal.
        /// </summary>
        private const string Namespace = "http://www.sped.fazenda.gov.br/nfse";

        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {
        }

        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            TCDPS dps = GerarDPS(nfse);
            // The name combines the note number and company code; FileMode.Create below overwrites
            // a file left by an earlier attempt for the same note.
            string localFile = Path.Combine(path_Arquivos.NFSe_Lote, string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas));

            // The root element name DPS and its namespace are supplied here, because TCDPS carries
            // only an XmlType and no root declaration of its own.
            XmlSerializer serializer = new XmlSerializer(typeof(TCDPS), new XmlRootAttribute { ElementName = "DPS", Namespace = Namespace, IsNullable = false });
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            // Binding the empty prefix to the layout namespace makes the serializer write it as a
            // plain xmlns, so no element gets a prefix.
            ns.Add(string.Empty, Namespace);
            // UTF8Encoding(false) writes no byte-order mark, and Indent false adds no whitespace
            // between elements.
            XmlWriterSettings settings = new XmlWriterSettings { Encoding = new UTF8Encoding(false), Indent = false, OmitXmlDeclaration = false };
            using (FileStream fs = new FileStream(localFile, FileMode.Create, FileAccess.Write, FileShare.None))
            using (XmlWriter writer = XmlWriter.Create(fs, settings))
            {
                writer.WriteStartDocument();
                serializer.Serialize(writer, dps, ns);
            }

            // PreserveWhitespace keeps the loaded text exactly as written, so signing and the
            // later Save do not reformat the content the signature covers.
            XmlDocument xmlDoc = new XmlDocument { PreserveWhitespace = true };
            xmlDoc.Load(localFile);
            // Signs the infDPS element, referenced by its Id attribute. The document is saved only
            // after this, so the file holds the signed form. Validation follows because the schema
            // set includes the signature schema.
            new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null).Assinar(xmlDoc, new List<string> { "infDPS" }, "Id");
            xmlDoc.Save(localFile);
            ValidarXml.ValidarXMLEnvio(xmlDoc);

            // The same in-memory document that was signed and validated is the one sent.
            var resposta = new Transmissao(_servicoNfse, certificado).EnviarDPS(xmlDoc);
            ConsultarNFSe.ProcessaRetorno(resposta, nfse, path_Arquivos);
        }

        internal static TCDPS GerarDPS(CAD_NFSe nfse)
        {
            // Only digits are kept. A result of exactly 11 digits is treated as a CPF, and any
            // other length as a CNPJ, both here and in the Id.
            string documento = SomenteNumeros(nfse.Emi_CPF_CNPJ);
            string serie = SomenteNumeros(nfse.SerieRPS);
            // Leading zeros are removed from nDPS. A number made only of zeros becomes an empty
            // string.
            string numero = SomenteNumeros(nfse.NumeroRPS).TrimStart('0');

            TCInfDPS inf = new TCInfDPS();
            // Fixed-width Id: "DPS", 7-digit municipality, 1 for CPF or 2 for CNPJ, 14-digit
            // document, 5-digit series, 15-digit number. For example, municipality 355030, CNPJ
            // 12345678000190, series "1" and number "00042" give DPS + 0355030 + 2 +
            // 12345678000190 + 00001 + 000000000000042, which is 45 characters.
            inf.Id = "DPS" + nfse.Emi_Cod_MunicipioIBGE.ToString().PadLeft(7, '0')
                   + (documento.Length == 11 ? "1" : "2") + documento.PadLeft(14, '0')
                   + serie.PadLeft(5, '0') + numero.PadLeft(15, '0');
            // Only tipopAmbiente 1 maps to Item1; every other value, 0 included, yields Item2.
            inf.tpAmb = nfse.tipopAmbiente == 1 ? TSTipoAmbiente.Item1 : TSTipoAmbiente.Item2;
            // The "zzz" specifier appends the local UTC offset, such as -03:00, taken from how
            // DataEmissao is interpreted.
            inf.dhEmi = nfse.DataEmissao.ToString("yyyy-MM-ddTHH:mm:sszzz");
            inf.verAplic = Helper.GetVersaoAplicacao();
            inf.serie = serie;
            inf.nDPS = numero;
            // The competence date is always the emission date, with no time part.
            inf.dCompet = nfse.DataEmissao.ToString("yyyy-MM-dd");
            inf.tpEmit = TSEmitenteDPS.Item1;
            inf.cLocEmi = nfse.Emi_Cod_MunicipioIBGE.ToString();

            TCInfoPrestador prest = inf.prest = new TCInfoPrestador();
            prest.ItemElementName = documento.Length == 11 ? ItemChoiceType2.CPF : ItemChoiceType2.CNPJ;
            prest.Item = documento;
            if (!string.IsNullOrWhiteSpace(nfse.Emi_Inscricao_Municipal))
                prest.IM = SomenteNumeros(nfse.Emi_Inscricao_Municipal);
            // Emi_OptanteSimplesNacional "1" selects opSimpNac Item3 and also sets regApTribSN.
            // That member is written only because its Specified flag is set, so other values leave
            // it out of the XML.
            prest.regTrib = new TCRegTrib();
            prest.regTrib.opSimpNac = nfse.Emi_OptanteSimplesNacional == "1" ? TSOpSimpNac.Item3 : TSOpSimpNac.Item1;
            if (nfse.Emi_OptanteSimplesNacional == "1")
            {
                prest.regTrib.regApTribSN = TSRegimeApuracaoSimpNac.Item1;
                prest.regTrib.regApTribSNSpecified = true;
            }
            prest.regTrib.regEspTrib = RegimeEspecial(nfse.Emi_RegimeEspecialTributacao);

            // The taker block is built only when a CPF/CNPJ is present; otherwise toma stays null
            // and the element is not written.
            if (!string.IsNullOrWhiteSpace(nfse.Cli_CPF_CNPJ))
            {
                string docTomador = SomenteNumeros(nfse.Cli_CPF_CNPJ);
                TCInfoPessoa toma = inf.toma = new TCInfoPessoa();
                toma.ItemElementName = docTomador.Length == 11 ? ItemChoiceType1.CPF : ItemChoiceType1.CNPJ;
                toma.Item = docTomador;
                toma.xNome = nfse.Cli_RazaoSocial;
                // A blank number becomes "S/N". A blank complement becomes null, so xCpl is
                // omitted rather than written empty.
                toma.end = new TCEndereco
                {
                    endNac = new TCEnderNac { cMun = nfse.Cli_Cod_Municipio.ToString(), CEP = SomenteNumeros(nfse.Cli_CEP) },
                    xLgr = nfse.Cli_Logradouro,
                    nro = string.IsNullOrWhiteSpace(nfse.Cli_Numero) ? "S/N" : nfse.Cli_Numero,
                    xCpl = string.IsNullOrWhiteSpace(nfse.Cli_Complemento) ? null : nfse.Cli_Complemento,
                    xBairro = nfse.Cli_Bairro
                };
                // Only the first address of a ';'-separated list is sent.
                if (!string.IsNullOrWhiteSpace(nfse.Cli_email))
                    toma.email = nfse.Cli_email.Split(';')[0];
            }

            TCServ serv = inf.serv = new TCServ();
            // When IncidenciaISSQN is "D" (in any case), the service place is the issuer's
            // municipality. Null or any other value uses CodCidadeIBGEIncidenciaISSQN.
            serv.locPrest = new TCLocPrest
            {
                cLocPrestacao = (nfse.IncidenciaISSQN != null && nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN).ToString()
            };
            // A blank municipal code becomes null, so cTribMun is left out instead of sent empty.
            serv.cServ = new TCCServ
            {
                cTribNac = CodigoTributacaoNacional(nfse.Cod_Servico),
                cTribMun = string.IsNullOrWhiteSpace(nfse.Cod_TributacaoMunicipio) ? null : nfse.Cod_TributacaoMunicipio,
                xDescServ = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false)
            };

            TCTribMunicipal tribMun = new TCTribMunicipal();
            tribMun.tribISSQN = TSTribISSQN.Item1;
            // Any positive ISSQN_Retido selects Item2; zero or negative selects Item1.
            tribMun.tpRetISSQN = nfse.ISSQN_Retido > 0 ? TSTipoRetISSQN.Item2 : TSTipoRetISSQN.Item1;
            inf.valores = new TCInfoValores
            {
                vServPrest = new TCVServPrest { vServ = Valor(nfse.Valor_Total_Servicos) },
                trib = new TCInfoTributacao { tribMun = tribMun, totTrib = new TCTribTotal { Item = TSTipoIndTotTrib.Item0 } }
            };

            return new TCDPS { versao = "1.00", infDPS = inf };
        }

        /// <summary>
        /// Null, empty and any string outside "1"–"6" and "9" fall to Item0.
        /// </summary>
        private static TSRegEspTrib RegimeEspecial(string regime)
        {
            switch (regime)
            {
                case "1": return TSRegEspTrib.Item1;
                case "2": return TSRegEspTrib.Item2;
                case "3": return TSRegEspTrib.Item3;
                case "4": return TSRegEspTrib.Item4;
                case "5": return TSRegEspTrib.Item5;
                case "6": return TSRegEspTrib.Item6;
                case "9": return TSRegEspTrib.Item9;
                default: return TSRegEspTrib.Item0;
            }
        }

        /// <summary>
        /// The national code has six digits: item and subitem of the LC 116 list and the
        /// desdobramento. A list code with item and subitem only ("01.07") takes the first
        /// desdobramento ("010701").
        /// </summary>
        private static string CodigoTributacaoNacional(string codigoServico)
        {
            // Tracing the fallback: "1.07" gives "107", which pads to "0107" and becomes "010701".
            // An empty or null code becomes "000001". Seven or more digits are cut to the first
            // six.
            string digitos = SomenteNumeros(codigoServico);
            return digitos.Length >= 6 ? digitos.Substring(0, 6) : digitos.PadLeft(4, '0') + "01";
        }

        private static string Valor(decimal valor)
        {
            // decimal Math.Round uses round-half-to-even by default, so 10.125 becomes "10.12" and
            // 10.135 becomes "10.14". The invariant culture keeps the dot separator whatever the
            // machine's locale is.
            return Math.Round(valor, 2).ToString("0.00", CultureInfo.InvariantCulture);
        }

        private static string SomenteNumeros(string texto)
        {
            // Null is treated as empty, so callers get "" instead of an exception.
            return new string((texto ?? string.Empty).Where(char.IsDigit).ToArray());
        }
    }
}
