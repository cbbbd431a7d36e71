using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Linq;
using System.Xml;
using Evvavex.Serialization.Xml;
using Evvavex.Util;

namespace Jalritor.NFS_e.SigIss_1_03 {
    internal class TransmitirNFSe : TransmitirV2 {
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse, CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos pathArquivos) : base(servicoNfse, nfse, certificado, pathArquivos) {
        }

        public override void Transmitir_NFSe() {

            tcDescricaoRps infoNfseEnvio = MontaDadosNFSeEnvio();

            SalvaClasseEnvioPrefeitura(infoNfseEnvio);

            GerarNotaResponse infoNfseRetorno = TransmitirNfse(infoNfseEnvio);

            ProcessarRetornoNfsePrefeitura(infoNfseRetorno);

        }

        private GerarNotaResponse TransmitirNfse(tcDescricaoRps nfseEnvio) {

            var transmissao = new Transmissao(ServicoNfse, Certificado);

            return transmissao.GerarNota(nfseEnvio);

        }

        private void ProcessarRetornoNfsePrefeitura(GerarNotaResponse gerarNotaResponse) {

            this.Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
            this.Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            var erros = gerarNotaResponse?.Mensagens;
            var retorno = gerarNotaResponse?.RetornoNota;

            if (!string.IsNullOrWhiteSpace(retorno?.autenticidade)) {
                this.Nfse.NumeroProtocolo = retorno.autenticidade;
                this.Nfse.Codigo_Verificacao = retorno.autenticidade;
            }

            if(retorno?.NotaSpecified == true && retorno.Nota > 0)
                this.Nfse.NumeroNFSe = retorno.Nota.ToString();


            if (!string.IsNullOrWhiteSpace(retorno?.autenticidade)) {
                var consultaNfse = new ConsultaNFSe();
                consultaNfse.Consultar(this.Nfse, Certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
            else if (erros != null && erros.Any()) {
                this.Nfse.SituacaoInfo = string.Join(Environment.NewLine, erros.Select(s => s?.id + " | " + s?.DescricaoErro + " Correção: " + s?.DescricaoProcesso));
                this.Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;

                if (erros.Any(x => x?.id == "E0040")) { // já foi processada, mas retornou erro E0040, consulta a NFSE e atualiza o status e número DPS
                    this.Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    this.Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    
                    var consultaNfse = new ConsultaNFSe();
                    consultaNfse.Consultar(this.Nfse, Certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }

            } else {
                this.Nfse.SituacaoInfo = "";
                this.Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada.");
            }
        }

        private tcDescricaoRps MontaDadosNFSeEnvio() {
            var infoEnvio = new tcDescricaoRps();


            Gerar_InformacoesLogin(infoEnvio);
            Gerar_InformacoesRps(infoEnvio);
            Gerar_Servico(infoEnvio);
            Gerar_Tomador(infoEnvio);


            return infoEnvio;
        }

        private void Gerar_InformacoesLogin(tcDescricaoRps descricaoRps) {

            descricaoRps.ccm = Nfse.Emi_Inscricao_Municipal.Int();
            descricaoRps.cnpj = Nfse.Emi_CPF_CNPJ;
            descricaoRps.cpf = ServicoNfse.Username;
            descricaoRps.senha = ServicoNfse.Password;
        }

        private void Gerar_InformacoesRps(tcDescricaoRps descricaoRps) {

            descricaoRps.rps_tipo = 1; // tipo RPS
            descricaoRps.rps_tipoSpecified = true;
            descricaoRps.rps_num = Nfse.NumeroNota.Int();
            descricaoRps.rps_numSpecified = true;
            descricaoRps.rps_serie = Nfse.SerieRPS;

            var dataAtual = DateTime.Now;

            descricaoRps.rps_dia = dataAtual.Day;
            descricaoRps.rps_diaSpecified = true;
            descricaoRps.rps_mes = dataAtual.Month;
            descricaoRps.rps_mesSpecified = true;
            descricaoRps.rps_ano = dataAtual.Year;
            descricaoRps.rps_anoSpecified = true;

        }
        private void Gerar_Servico(tcDescricaoRps descricaoRps) {

            if (string.IsNullOrWhiteSpace(Nfse.Cod_Servico))
                throw new NFSeCustomException("Lista de Serv.LC 116/03 inválida.");
            else
                descricaoRps.servico = Nfse.Cod_Servico.Int();


            DefineTributacaoServico(descricaoRps);
            descricaoRps.aliquota = Nfse.AliquotaISS.ValorDecimalToString(2, ',');

            var incidenciaISSQN = Nfse.IncidenciaISSQN.ToUpper() == "D" ? Nfse.Emi_Cod_MunicipioIBGE.ToString() : Nfse.CodCidadeIBGEIncidenciaISSQN.ToString();
            descricaoRps.cod_municipio_prestacao_servico = incidenciaISSQN;
            descricaoRps.cod_municipio_incidencia = incidenciaISSQN;

            descricaoRps.valor = Nfse.Valor_Total_Servicos.ValorDecimalToString(2, ',');
            descricaoRps.@base = Nfse.Base_Calculo.ValorDecimalToString(2, ',');

            if (Nfse.ISSQN_Retido.Round(2) > 0 && Nfse.IncidenciaISSQN.ToUpper() == "F")
                descricaoRps.retencao_iss = Nfse.ISSQN_Retido.ValorDecimalToString(2, ',');

            if (Nfse.IRRF > 0) descricaoRps.ir = Nfse.IRRF.ValorDecimalToString(2, ',');
            if (Nfse.PIS > 0) descricaoRps.pis = Nfse.PIS.ValorDecimalToString(2, ',');
            if (Nfse.Cofins > 0) descricaoRps.cofins = Nfse.Cofins.ValorDecimalToString(2, ',');
            if (Nfse.CSLL > 0) descricaoRps.csll = Nfse.CSLL.ValorDecimalToString(2, ',');
            if (Nfse.INSS > 0) descricaoRps.inss = Nfse.INSS.ValorDecimalToString(2, ',');

            descricaoRps.descricaoNF = MontarDescricaoProdutosHelper.MontaDescricao(Nfse, false);

        }

        private void DefineTributacaoServico(tcDescricaoRps descricaoRps) {

            if (Nfse.Emi_OptanteSimplesNacional.Byte() == 1) { //1 – Sim - Nota de Imunidade
                descricaoRps.situacao = "is";
                descricaoRps.incentivo_fiscal = 1;
                descricaoRps.incentivo_fiscalSpecified = true;
            } else if (Nfse.IncidenciaISSQN.ToUpper() == "F") { // NF = Nota de ISS fora do município
                descricaoRps.situacao = "nt";
            } else if (Nfse.ISSQN_Retido > 0) {//TT = Nota de ISS Retida tributada no município de Londrina 
                descricaoRps.situacao = "tt";
            } else if (Nfse.ISSQN_Retido == 0) {// TP = Nota de ISS tributada no município de Londrina
                descricaoRps.situacao = "tp";
            }

        }

        private void Gerar_Tomador(tcDescricaoRps descricaoRps) {

            descricaoRps.tomador_tipo = BuscarTipoTomador();
            descricaoRps.tomador_cnpj = Nfse.Cli_CPF_CNPJ;

            if (!string.IsNullOrWhiteSpace(Nfse.Cli_Inscricao_Municipal))
                descricaoRps.tomador_im = Nfse.Cli_Inscricao_Municipal;

            if (!string.IsNullOrWhiteSpace(Nfse.Cli_Inscricao_Estadual))
                descricaoRps.tomador_ie = Nfse.Cli_Inscricao_Estadual;

            if (!string.IsNullOrWhiteSpace(Nfse.Cli_RazaoSocial))
                descricaoRps.tomador_razao = Nfse.Cli_RazaoSocial;

            descricaoRps.tomador_endereco = Nfse.Cli_Logradouro;
            descricaoRps.tomador_numero = !string.IsNullOrWhiteSpace(Nfse.Cli_Numero) ? Nfse.Cli_Numero : "S/N";
            descricaoRps.tomador_complemento = string.IsNullOrWhiteSpace(Nfse.Cli_Complemento) ? null : Nfse.Cli_Complemento;
            descricaoRps.tomador_bairro = Nfse.Cli_Bairro;
            descricaoRps.tomador_cod_cidade = Nfse.Cli_Cod_Municipio.ToString();
            descricaoRps.tomador_CEP = Nfse.Cli_CEP;

            if (!string.IsNullOrWhiteSpace(Nfse?.Cli_Telefone)) {
                descricaoRps.tomador_fone = new string(Nfse.Cli_Telefone.Where(Char.IsDigit).ToArray());
            }

            if (!string.IsNullOrWhiteSpace(Nfse?.Cli_email)) {
                // olhar válido apenas com um e-mail valido!
                descricaoRps.tomador_email = Nfse.Cli_email.Contains(";") ? Nfse.Cli_email.Split(';')[0] : Nfse.Cli_email;
            }
        }

        private void SalvaClasseEnvioPrefeitura(tcDescricaoRps descricaoRps) {

            XmlDocument xmlDoc = XmlHelper.Serialize(descricaoRps);
            TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);
            Nfse.RetornoXML = xmlDoc.OuterXml;

            var path = System.IO.Path.Combine(PathArquivos.NFSe_Lote, $"nfse_lote_{Nfse.NumeroNota}_{Nfse.CodEmpresas}.xml");
            XMLHelper.SalvaClasseDiscoSerializadaXml(path, descricaoRps);
        }

        private int BuscarTipoTomador() {
            if (this.Nfse.Cli_CPF_CNPJ.Length == 11) {
                return 2;
            } else if (this.Nfse.Emi_Cod_MunicipioIBGE != this.Nfse.Cli_Cod_Municipio) {
                return 4;
            } else
                return 3;
        }
    }
}
namespace Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://iss.londrina.pr.gov.br/ws/v1_03")]
    [System.Xml.Serialization.XmlRootAttribute("DescricaoRps", Namespace="http://iss.londrina.pr.gov.br/ws/v1_03")]
    public class tcDescricaoRps {
        
        private int ccmField;
        
        private string cnpjField;
        
        private string cpfField;
        
        private string senhaField;
        
        private string aliquotaField;
        
        private int servicoField;
        
        private string codigo_obraField;
        
        private string obra_artField;
        
        private string situacaoField;
        
        private string valorField;
        
        private string baseField;
        
        private string irField;
        
        private string pisField;
        
        private string cofinsField;
        
        private string csllField;
        
        private string inssField;
        
        private string retencao_issField;
        
        private int incentivo_fiscalField;
        
        private bool incentivo_fiscalFieldSpecified;
        
        private string cod_municipio_prestacao_servicoField;
        
        private string cod_pais_prestacao_servicoField;
        
        private string cod_municipio_incidenciaField;
        
        private string descricaoNFField;
        
        private int tomador_tipoField;
        
        private string tomador_cnpjField;
        
        private string tomador_emailField;
        
        private string tomador_ieField;
        
        private string tomador_imField;
        
        private string tomador_razaoField;
        
        private string tomador_enderecoField;
        
        private string tomador_numeroField;
        
        private string tomador_complementoField;
        
        private string tomador_bairroField;
        
        private string tomador_CEPField;
        
        private string tomador_cod_cidadeField;
        
        private string tomador_foneField;
        
        private string tomador_ramalField;
        
        private string tomador_faxField;
        
        private int rps_numField;
        
        private bool rps_numFieldSpecified;
        
        private string rps_serieField;
        
        private int rps_tipoField;
        
        private bool rps_tipoFieldSpecified;
        
        private int rps_diaField;
        
        private bool rps_diaFieldSpecified;
        
        private int rps_mesField;
        
        private bool rps_mesFieldSpecified;
        
        private int rps_anoField;
        
        private bool rps_anoFieldSpecified;
        
        private int nfse_substituidaField;
        
        private bool nfse_substituidaFieldSpecified;
        
        private int rps_substituidoField;
        
        private bool rps_substituidoFieldSpecified;
        
        private int obra_alvara_numeroField;
        
        private bool obra_alvara_numeroFieldSpecified;
        
        private int obra_alvara_anoField;
        
        private bool obra_alvara_anoFieldSpecified;
        
        private string obra_local_loteField;
        
        private string obra_local_quadraField;
        
        private string obra_local_bairroField;
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int ccm {
            get {
                return this.ccmField;
            }
            set {
                this.ccmField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string cnpj {
            get {
                return this.cnpjField;
            }
            set {
                this.cnpjField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string cpf {
            get {
                return this.cpfField;
            }
            set {
                this.cpfField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string senha {
            get {
                return this.senhaField;
            }
            set {
                this.senhaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string aliquota {
            get {
                return this.aliquotaField;
            }
            set {
                this.aliquotaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int servico {
            get {
                return this.servicoField;
            }
            set {
                this.servicoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string codigo_obra {
            get {
                return this.codigo_obraField;
            }
            set {
                this.codigo_obraField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string obra_art {
            get {
                return this.obra_artField;
            }
            set {
                this.obra_artField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string situacao {
            get {
                return this.situacaoField;
            }
            set {
                this.situacaoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string valor {
            get {
                return this.valorField;
            }
            set {
                this.valorField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string @base {
            get {
                return this.baseField;
            }
            set {
                this.baseField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ir {
            get {
                return this.irField;
            }
            set {
                this.irField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string pis {
            get {
                return this.pisField;
            }
            set {
                this.pisField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string cofins {
            get {
                return this.cofinsField;
            }
            set {
                this.cofinsField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string csll {
            get {
                return this.csllField;
            }
            set {
                this.csllField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string inss {
            get {
                return this.inssField;
            }
            set {
                this.inssField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string retencao_iss {
            get {
                return this.retencao_issField;
            }
            set {
                this.retencao_issField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int incentivo_fiscal {
            get {
                return this.incentivo_fiscalField;
            }
            set {
                this.incentivo_fiscalField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool incentivo_fiscalSpecified {
            get {
                return this.incentivo_fiscalFieldSpecified;
            }
            set {
                this.incentivo_fiscalFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string cod_municipio_prestacao_servico {
            get {
                return this.cod_municipio_prestacao_servicoField;
            }
            set {
                this.cod_municipio_prestacao_servicoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string cod_pais_prestacao_servico {
            get {
                return this.cod_pais_prestacao_servicoField;
            }
            set {
                this.cod_pais_prestacao_servicoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string cod_municipio_incidencia {
            get {
                return this.cod_municipio_incidenciaField;
            }
            set {
                this.cod_municipio_incidenciaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string descricaoNF {
            get {
                return this.descricaoNFField;
            }
            set {
                this.descricaoNFField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int tomador_tipo {
            get {
                return this.tomador_tipoField;
            }
            set {
                this.tomador_tipoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_cnpj {
            get {
                return this.tomador_cnpjField;
            }
            set {
                this.tomador_cnpjField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_email {
            get {
                return this.tomador_emailField;
            }
            set {
                this.tomador_emailField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_ie {
            get {
                return this.tomador_ieField;
            }
            set {
                this.tomador_ieField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_im {
            get {
                return this.tomador_imField;
            }
            set {
                this.tomador_imField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_razao {
            get {
                return this.tomador_razaoField;
            }
            set {
                this.tomador_razaoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_endereco {
            get {
                return this.tomador_enderecoField;
            }
            set {
                this.tomador_enderecoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_numero {
            get {
                return this.tomador_numeroField;
            }
            set {
                this.tomador_numeroField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_complemento {
            get {
                return this.tomador_complementoField;
            }
            set {
                this.tomador_complementoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_bairro {
            get {
                return this.tomador_bairroField;
            }
            set {
                this.tomador_bairroField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_CEP {
            get {
                return this.tomador_CEPField;
            }
            set {
                this.tomador_CEPField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_cod_cidade {
            get {
                return this.tomador_cod_cidadeField;
            }
            set {
                this.tomador_cod_cidadeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_fone {
            get {
                return this.tomador_foneField;
            }
            set {
                this.tomador_foneField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_ramal {
            get {
                return this.tomador_ramalField;
            }
            set {
                this.tomador_ramalField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tomador_fax {
            get {
                return this.tomador_faxField;
            }
            set {
                this.tomador_faxField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int rps_num {
            get {
                return this.rps_numField;
            }
            set {
                this.rps_numField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool rps_numSpecified {
            get {
                return this.rps_numFieldSpecified;
            }
            set {
                this.rps_numFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string rps_serie {
            get {
                return this.rps_serieField;
            }
            set {
                this.rps_serieField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int rps_tipo {
            get {
                return this.rps_tipoField;
            }
            set {
                this.rps_tipoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool rps_tipoSpecified {
            get {
                return this.rps_tipoFieldSpecified;
            }
            set {
                this.rps_tipoFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int rps_dia {
            get {
                return this.rps_diaField;
            }
            set {
                this.rps_diaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool rps_diaSpecified {
            get {
                return this.rps_diaFieldSpecified;
            }
            set {
                this.rps_diaFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int rps_mes {
            get {
                return this.rps_mesField;
            }
            set {
                this.rps_mesField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool rps_mesSpecified {
            get {
                return this.rps_mesFieldSpecified;
            }
            set {
                this.rps_mesFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int rps_ano {
            get {
                return this.rps_anoField;
            }
            set {
                this.rps_anoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool rps_anoSpecified {
            get {
                return this.rps_anoFieldSpecified;
            }
            set {
                this.rps_anoFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int nfse_substituida {
            get {
                return this.nfse_substituidaField;
            }
            set {
                this.nfse_substituidaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool nfse_substituidaSpecified {
            get {
                return this.nfse_substituidaFieldSpecified;
            }
            set {
                this.nfse_substituidaFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int rps_substituido {
            get {
                return this.rps_substituidoField;
            }
            set {
                this.rps_substituidoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool rps_substituidoSpecified {
            get {
                return this.rps_substituidoFieldSpecified;
            }
            set {
                this.rps_substituidoFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int obra_alvara_numero {
            get {
                return this.obra_alvara_numeroField;
            }
            set {
                this.obra_alvara_numeroField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool obra_alvara_numeroSpecified {
            get {
                return this.obra_alvara_numeroFieldSpecified;
            }
            set {
                this.obra_alvara_numeroFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int obra_alvara_ano {
            get {
                return this.obra_alvara_anoField;
            }
            set {
                this.obra_alvara_anoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool obra_alvara_anoSpecified {
            get {
                return this.obra_alvara_anoFieldSpecified;
            }
            set {
                this.obra_alvara_anoFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string obra_local_lote {
            get {
                return this.obra_local_loteField;
            }
            set {
                this.obra_local_loteField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string obra_local_quadra {
            get {
                return this.obra_local_quadraField;
            }
            set {
                this.obra_local_quadraField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string obra_local_bairro {
            get {
                return this.obra_local_bairroField;
            }
            set {
                this.obra_local_bairroField = value;
            }
        }
    }
}
