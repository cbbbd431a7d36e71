using Jalritor.Util;
using System.Collections.Generic;

namespace Jalritor.NF_e.Entidade
{
    /// <summary>
    /// Parâmetros para realizar o Download de NFes junto ao WebService
    /// </summary>
    public class NFeDownload : IEntidade
    {
        public NFeDownload()
        {
            // ListaChaves starts empty so callers can Add keys at once; GerarXml rejects it if it
            // is still empty when sent.
            ListaChaves = new List<string>();
        }

        /// <summary>
        /// CNPJ da Empresa
        /// </summary>
        public string CNPJ { get; set; }

        /// <summary>
        /// <para>1-Producao</para>
        /// <para>2-Homologacao</para>
        /// </summary>
        public int Ambiente { get; set; }

        /// <summary>
        /// Codigo da UF
        /// <para>Int32</para>
        /// </summary>
        public int CodUF { get; set; }

        /// <summary>
        /// Lista de chaves para download de NFes
        /// <para>http://www.nfe.fazenda.gov.br/portal/webServices.aspx?tipoConteudo=sZ/N5NVjgHc=</para>
        /// </summary>
        public List<string> ListaChaves { get; set; }

        /// <summary>
        /// Caminho para salvar o XML retornado pelo Webservice.
        /// </summary>
        public string Path_Salvar { get; set; }

        /// <summary>
        /// Caminho do XML Retornado pelo Portal
        /// </summary>
        public string CaminhoArquivo { get; set; }

        /// <summary>
        /// Mensagem de retorno do processamento da Download.
        /// </summary>
        public string MsgErro { get; set; }

        /// <summary>
        /// Transmitir as Notas no Padrão 4.00
        /// </summary>
        public bool TransmitirNFe4_00 { get; set; }
    }

    /// <summary>
    /// Classe base de informações para realizar o Download de Documentos Fiscais junto ao WebService do portal Nacional
    /// </summary>
    public class DownloadDocFiscais : IEntidade
    {
        public DownloadDocFiscais()
        {
            // ListaItens starts empty; ProcessarRetorno appends to it and never clears it, so
            // repeated searches with the same instance accumulate results.
            ListaItens = new List<DownloadDocFiscaisItens>();
        }

        private string _NSU;

        /// <summary>
        /// Numero de identificação do Ambiente:
        /// 1 - Produção
        /// 2 - Homologação
        /// </summary>
        public int Ambiente { get; set; }

        /// <summary>
        /// Código do estado destino do objeto
        /// </summary>
        public int CodUF { get; set; }

        /// <summary>
        /// Numero de CNPJ da empresa
        /// </summary>
        public string CNPJ { get; set; }

        /// <summary>
        /// Numero Sequencial único dos objetos destinados a empresa
        /// </summary>
        public string NSU
        {
            get { return _NSU; }
            // Negative NSU values are stored as "0". A non-numeric value is kept as given if
            // ConversorHelper.Int does not return a negative for it.
            set { if (ConversorHelper.Int(value) < 0) _NSU = "0"; else _NSU = value; }
        }

        /// <summary>
        /// Marca a consulta com um NSU unico
        /// </summary>
        public bool NSUUnico { get; set; }

        /// <summary>
        /// Ultimo NSU pesquisado na solicitação atual
        /// </summary>
        public string UltimoNSU { get; set; }

        /// <summary>
        /// Numero da chave de acesso para faser o download de uma NFe específica
        /// </summary>
        public string chaveNFDownload { get; set; }

        /// <summary>
        /// Lista dos documentos fiscais desvudos no portal
        /// </summary>
        public List<DownloadDocFiscaisItens> ListaItens { get; set; }

        /// <summary>
        /// Caminho para salvar o XML retornado pelo Webservice.
        /// </summary>
        public string Path_Salvar { get; set; }

        /// <summary>
        /// Caminho do XML Retornado pelo Portal
        /// </summary>
        public string CaminhoArquivo { get; set; }

        /// <summary>
        /// Mensagem de retorno do processamento da Download.
        /// </summary>
        public string MsgErro { get; set; }

    }

    /// <summary>
    /// Itens de Documento Fiscais retonados pelo Wenservice
    /// </summary> 
    public class DownloadDocFiscaisItens
    {
        /// <summary>
        /// Numero da NFe
        /// </summary>
        public int NumeroNFe { get; set; }

        /// <summary>
        /// Numero de identificação da NFe
        /// </summary>
        public string ChaveNFeId { get; set; }

        /// <summary>
        /// Numero do CNPJ/CPF do emitente da NFe
        /// </summary>
        public string Emit_CNPJCPF { get; set; }

        /// <summary>
        /// Nome ou Razão Social do emitente da NFe
        /// </summary>
        public string Emit_NomeRazaoSocial { get; set; }

        /// <summary>
        /// Data e Hora de Emissão da NFe
        /// </summary>
        public string DataHoraEmissao { get; set; }

        /// <summary>
        /// Tipo de emissão da NFe
        /// 0 - Operação de Entrda
        /// 1 - Operação de Saida
        /// </summary>
        public int TipoEmissao { get; set; }

        /// <summary>
        /// Valor total da NFe
        /// </summary>
        public decimal ValorTotal { get; set; }

        /// <summary>
        /// Situação atual da NFe
        /// </summary>
        public Situacao_NFE UsoAutorizado { get; set; }

        /// <summary>
        /// Numero Sequencial único   da NFe
        /// </summary>
        public string NSU { get; set; }
    }
}
