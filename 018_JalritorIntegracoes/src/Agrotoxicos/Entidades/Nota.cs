using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;

namespace Jalritor.Integracoes.Agrotoxicos.Entidades
{
    /// <summary>
    /// Classe de entidade Nota
    /// </summary>
    public class Nota
    {
        #region Atributos
        /// <summary>
        /// Holds the normalized registry set through ClienteRenasem; it stays null until a
        /// non-blank value is set.
        /// </summary>
        private string _ClienterenasemFormatado;
        #endregion

        #region Construtor
        /// <summary>
        /// Construtor Nota
        /// </summary>
        public Nota()
        {
            // Starts with an empty item list so that loops over NotaItens do not fail on a new
            // invoice.
            NotaItens = new List<NotaItem>();
        }
        #endregion

        #region Propriedades
        /// <summary>
        /// Nota integrada
        /// </summary>
        public bool Integrada { get; set; }
        /// <summary>
        /// Identificador único da integração
        /// </summary>
        public int IDIntegracao { get; set; }
        /// <summary>
        /// Código da empresa que emitiu a nota na aplicação Renasem
        /// </summary>
        public int CodEmpresas { get; set; }
        /// <summary>
        /// CNPJ da empresa
        /// </summary>
        public string CNPJEmpresa { get; set; }
        /// <summary>
        /// Chave de autenticação da empresa
        /// </summary>
        public string RegistroHashEmpresa { get; set; }
        /// <summary>
        /// CNPJ da empresa de descarte de inservíveis cadastrada na aplicação
        /// </summary>
        public string CNPJEmpresaDescarteEmbalagem { get; set; }
        /// <summary>
        /// Código da nota na aplicação Renasem (CodNotas)
        /// </summary>
        public int CodNotas { get; set; }
        /// <summary>
        /// Número da nota de origem (Somente para devoluções)
        /// </summary>
        public int CodNotaOrigem { get; set; }
        /// <summary>
        /// Chave de acesso para pode visualizar o PDF ou XML da NFCe (SIGEN)
        /// </summary>
        public string ChaveAcesso { get; set; }
        /// <summary>
        /// Número do receituário referênciado na nota (SID-AGO)
        /// </summary>
        public string NumeroReceita { get; set; }
        /// <summary>
        /// Se for true, exclui as informações enviadas por aquela nota
        /// </summary>
        public bool Cancelada { get; set; }
        /// <summary>
        /// Motivo de cancelamento da Nota (Somente PRODAGRO)
        /// </summary>
        public string MotivoCancelamento { get; set; }
        /// <summary>
        /// Número da nota
        /// </summary>
        public long NumeroNF { get; set; }
        /// <summary>
        /// Série da nota
        /// </summary>
        public string SerieNF { get; set; }
        /// <summary>
        /// Data e hora da emissão da nota
        /// </summary>
        public DateTime DataEmissao { get; set; }
        /// <summary>
        /// Se for true é saída, caso contrário é entrada
        /// </summary>
        public bool OperacaoSaida { get; set; }
        /// <summary>
        /// Tipo de operação da nota
        /// </summary>
        public TipoOperacao TipoOperacao { get; set; }
        /// <summary>
        /// CPF ou CNPJ do cliente (sem máscara)
        /// </summary>
        public string CPFCNPJCliente { get; set; }
        /// <summary>
        /// Nome do cliente
        /// </summary>
        public string NomeCliente { get; set; }
        /// <summary>
        /// Endereço do cliente
        /// </summary>
        public string EnderecoCliente { get; set; }
        /// <summary>
        /// Bairro do cliente
        /// </summary>
        public string BairroCliente { get; set; }
        /// <summary>
        /// Nome da cidade do cliente
        /// </summary>
        public string NomeCidadeCliente { get; set; }
        /// <summary>
        /// Sigla do estado do cliente
        /// </summary>
        public string UfCliente { get; set; }
        /// <summary>
        /// Código IBGE do município do cliente
        /// </summary>
        public int CodCidadeIBGECliente { get; set; }
        /// <summary>
        /// Cliente fora do estado?
        /// </summary>
        public bool ClienteForaEstado { get; set; }
        /// <summary>
        /// Se é true, é nota de revenda (não grava os valores dos campos ClienterenasemFormatado e CPFCNPJClienteRevenda)
        /// </summary>
        public bool ClienteRevenda { get; set; }
        /// <summary>
        /// Número do Renasem do cliente formatado (2 primeiros dígitos letras maisúculas, último grupo composto de 10 números: Ex.: GO-1234/0000000001) (SIDAGO)
        /// </summary>
        public string ClienteRenasem
        {
            get
            {
                return _ClienterenasemFormatado;
            }
            set
            {
                // A blank value is ignored, so the previous value is kept instead of being
                // cleared.
                if (string.IsNullOrWhiteSpace(value)) return;

                string registroOriginal = value;
                string resultado = string.Empty;
                // Two word characters, an optional space or dash, a code, an optional space or
                // slash, then four or more digits. For example "go 1234 2020" becomes "GO-1234/2020".
                Regex regex = new Regex(@"(\w{2})[\s-]?(\w+)[\s/]?(\d{4,})");
                Match match = regex.Match(registroOriginal);
                if (match.Success)
                {
                    string estado = match.Groups[1].Value.ToUpper();
                    string codUnico = match.Groups[2].Value;
                    string ano = match.Groups[3].Value;
                    // Output uses a dash and a slash; only the first two characters are
                    // upper-cased.
                    resultado = estado + '-' + codUnico + '/' + ano;
                }
                // Input that does not match stores an empty string, not the original value.
                _ClienterenasemFormatado = resultado;
            }
        }
        /// <summary>
        /// Lista de produtos nos itens da nota
        /// </summary>
        public List<NotaItem> NotaItens { get; set; }
        #endregion
    }

    /// <summary>
    /// Classe de entidade NotaItem
    /// </summary>
    public class NotaItem
    {
        #region Propriedades
        /// <summary>
        /// Nota integrada?
        /// </summary>
        public bool Integrado { get; set; }
        /// <summary>
        /// Identificador único da integração
        /// </summary>
        public int IDIntegracao { get; set; }
        /// <summary>
        /// Código da nota na aplicação Renasem (CodNotas)
        /// </summary>
        public int CodNotas { get; set; }
        /// <summary>
        /// Código do produto na aplicação Renasem (CodProdutos)
        /// </summary>
        public int CodProdutos { get; set; }
        /// <summary>
        /// Código da cultivar, se houver (Semente)
        /// </summary>
        public int CodCultivar { get; set; }
        /// <summary>
        /// Código da categoria de semente, se houver (Semente)
        /// </summary>
        public int CodCategoriaSementes { get; set; }
        /// <summary>
        /// Lote do produto (SIDAGO)
        /// </summary>
        public string NumeroLote { get; set; }
        /// <summary>
        /// Descrição do produto
        /// </summary>
        public string DescricaoProduto { get; set; }
        /// <summary>
        /// Unidade do produto
        /// </summary>
        public string UnidadeVenda { get; set; }
        /// <summary>
        /// NCM do produto
        /// </summary>
        public string NCMProduto { get; set; }
        /// <summary>
        /// Quantidade de embalagens comercializadas
        /// </summary>
        private int _quantidade;
        /// <summary>
        /// Unless NaoConverterQuantidadeEmbalagem is set, the first read converts the stored value.
        /// For example 10 * 5 / 2 gives 25. Later reads return the same converted value.
        /// </summary>
        public int Quantidade
        {
            get
            {
                // The first read stores the converted value, so later reads return the same
                // number.
                if (!QuantidadeJaCalculada && NaoConverterQuantidadeEmbalagem == 0)
                {
                    // This divides by VolumeEmbalagem, so a zero volume throws. The cast drops the
                    // fraction, so 7.9 becomes 7.
                    _quantidade = (int)(_quantidade * ConversorUnidadeVolumeEmbalagem / VolumeEmbalagem);
                    QuantidadeJaCalculada = true;
                    return _quantidade;
                }
                else
                {
                    return _quantidade;
                }
            }
            set
            {
                _quantidade = value;
            }
        }

        /// <summary>
        /// This is public and is not reset by the setter, so a new value set after a read is never
        /// converted.
        /// </summary>
        public bool QuantidadeJaCalculada = false;
        /// <summary>
        /// Quantidade líquida total de produtos vendidos (quantidade * volume da embalagem) (SIGA)
        /// </summary>
        public decimal QuantidadeLiquida { get; set; }
        /// <summary>
        /// Volume da embalagem do produto na aplicação Renasem
        /// </summary>
        public decimal VolumeEmbalagem { get; set; }
        /// <summary>
        /// Código de integração do Produto
        /// </summary>
        public int CodigoIntegracaoProduto { get; set; }
        /// <summary>
        /// Código de integração da unidade de medida do produto
        /// </summary>
        public int CodigoIntegracaoUnidadeMedida { get; set; }
        /// <summary>
        /// Se for 1, NÃO converte a quantidade de produtos comercializáveis com o volume da embalagem (ES)
        /// </summary>
        public byte NaoConverterQuantidadeEmbalagem { get; set; }
        /// <summary>
        /// Conversor da manipulação do volume da quantidade com o volume da embalagem (ES)
        /// </summary>
        public decimal ConversorUnidadeVolumeEmbalagem { get; set; }
        /// <summary>
        /// Número do receituário do produto (SIDAGO)
        /// </summary>
        public string NumeroReceituario { get; set; }
        /// <summary>
        /// Número do ART/TRT que autorizou a venda do produto (SIGA)
        /// </summary>
        public string NumeroARTTRT { get; set; }
        /// <summary>
        /// Receituário integrado
        /// </summary>
        public bool ReceituarioIntegrado { get; set; }
        /// <summary>
        /// Código de integração do tipo de tratamento aplicado (SISDEV-AGRO)
        /// </summary>
        public int CodigoIntegracaoLocalAplicacao { get; set; }
        /// <summary>
        /// Número da Nota Fiscal
        /// </summary>
        public long NumeroNota { get; set; }
        /// <summary>
        /// Número do DAR (SIDAGO)
        /// </summary>
        public string NrDarIdea { get; set; }
        /// <summary>
        /// Número de Fase do DAR (SIDAGO)
        /// </summary>
        public string NrDarFase { get; set; }
        #endregion
    }
    /// <summary>
    /// Classe de entidade NotaRetorno
    /// </summary>
    public class NotaRetorno
    {
        #region Propriedades
        /// <summary>
        /// Código da Nota na aplicação RenasemOnline Agrotoxicos
        /// </summary>
        public int CodNotas { get; set; }
        /// <summary>
        /// Código do Produto na aplicação RenasemOnline Agrotoxicos
        /// </summary>
        public int CodProdutos { get; set; }
        /// <summary>
        /// Numero do lote do Produto na aplicação RenasemOnline Agrotoxicos
        /// </summary>
        public string Lote { get; set; }
        /// <summary>
        /// Identificador único da integração
        /// </summary>
        public int? IDIntegracao { get; set; }
        /// <summary>
        /// Tipo de controle da nota que será enviado pelo RenasemOnline Agrotoxicos
        /// </summary>
        public Enumerados.TipoIntegracao TipoIntegracao { get; set; }
        /// <summary>
        /// Confirmação da integração feita com o sistema do cliente
        /// </summary>
        public bool Integrado { get; set; }
        /// <summary>
        /// Confirmação de nota cancelada
        /// </summary>
        public bool IntegradoCancelamento { get; set; }
        /// <summary>
        /// Motivo do não cadastro do registro no sistema do cliente
        /// </summary>
        public string Motivo { get; set; }
        #endregion
    }
}
