/*
 * Models an e-commerce order: header data, a buyer with three addresses, items and payments.
 * Observation lines come in through write-only setters such as FormaDeEnvio and MeioDePagamento,
 * and through the Observacoes setter; each setter appends a labeled line to a private list.
 * Reading Observacoes joins those lines with newlines, turns br tags into newlines and passes the
 * result through TextoHelper.RetirarTagHtml. The constructor creates the buyer and both lists,
 * which the setters rely on, and Comprador does the same for its addresses.
 */
using Jalritor.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class Pedido
    {
        /// <summary>
        /// ListaObservacoes has no initializer, so it must be created here before any labeled
        /// setter runs, including setters in an object initializer, which run after this body;
        /// Pagamentos is left null.
        /// </summary>
        public Pedido()
        {
            this.Comprador = new Comprador();
            this.ListaPedidoItens = new List<PedidoItem>();
            this.ListaObservacoes = new List<string>();
        }

        public int CodPedidoPreVendaERP { get; set; }

        public string Id { get; set; }
        public string Numero { get; set; }

        public DateTime DataCriacao { get; set; }

        public string CompradorNome { get; set; }
        public string CompradorTelefone { get; set; }
        public string CompradorCPFCNPJ { get; set; }

        /// <summary>
        /// Maps null to String.Empty and passes any other value unchanged, so the grid column never
        /// gets null.
        /// </summary>
        public string CompradorCPFCNPJGrid => !string.IsNullOrEmpty(CompradorCPFCNPJ) ? CompradorCPFCNPJ : String.Empty;

        public decimal ValorFrete { get; set; }

        public TipoFrete TipoFrete { get; set; }

        public decimal ValorDescontos { get; set; }
        public decimal ValorAcrescimos { get; set; }
        public decimal ValorTotal { get; set; }
        public bool Integrado { get; set; }

        public string Observacoes
        {
            get
            {
                // Rebuilt on each read. For example, entries "Forma de Envio: PAC" and "Observação
                // do Cliente: a<br>b" come out as three lines: the first entry, "Observação do
                // Cliente: a" and "b".
                string obsRetorno = String.Empty;
                foreach (string observacao in ListaObservacoes)
                {
                    // A newline goes only between entries, never before the first.
                    if (!String.IsNullOrEmpty(obsRetorno))
                        obsRetorno += Environment.NewLine;

                    obsRetorno += observacao;
                }

                // These replacements run before RetirarTagHtml, so the four br spellings reach it
                // as newlines rather than as tags.
                obsRetorno =
                    obsRetorno.Replace("<br/>", Environment.NewLine).
                               Replace("</br>", Environment.NewLine).
                               Replace("<br />", Environment.NewLine).
                               Replace("<br>", Environment.NewLine);

                obsRetorno = Evvavex.Util.TextoHelper.
                    RetirarTagHtml(obsRetorno);

                return obsRetorno;
            }
            set
            {
                // Setting appends rather than replaces: each non-empty value adds another labeled
                // entry, and null or empty is ignored. Reading returns the joined, tag-processed
                // text of all entries, not the last value set.
                if (!String.IsNullOrEmpty(value))
                    ListaObservacoes.Add("Observação do Cliente: " + value);
            }
        }

        public string Status { get; set; }
        public int? StatusId { get; set; }
        public TipoStatus TipoStatus { get; set; }

        public TipoSituacao Situacao { get; set; }

        /// <summary>
        /// Starts true, the only flag in this class with a true default.
        /// </summary>
        public bool VerificarConfiguracaoTelefoneObrigatorio { get; set; } = true;

        public bool CpfConsumidorFinal { get; set; } = false;

        public int CodFuncionarios { get; set; }
        public bool PossuiPagamentoOnlineNaoAprovado { get; set; }
        public string CodigoRastreio { get; set; }
        public DateTime? DataEnvio { get; set; }
        public bool CodigoRastreioIntegradoEcommerce { get; set; }

        public Comprador Comprador { get; set; }

        public List<PedidoItem> ListaPedidoItens { get; set; }

        public bool? ImportarInformacoesClientesLetraMaiuscula { get; set; }

        /// <summary>
        /// Write-only: the text is converted by ConversorHelper.Date and stored in DataCriacao.
        /// </summary>
        public string DataCriacaoString { set { DataCriacao = Evvavex.Util.ConversorHelper.Date(value); } }

        public string CodigoFuncionarioIntegracao { get; set; }

        public string CodigoNaturezaOperacaoIntegracao { get; set; }
        
        public string DataUltimaAlteracao { get; set; }

        public string CNPJIntermediador { get; set; }
        public string IdentificacaoCadastroIntermediador { get; set; }

        public string Transportador { get; set; }
        
        /// <summary>
        /// Backing list for Observacoes and the labeled write-only setters; created in the
        /// constructor and never exposed directly.
        /// </summary>
        private List<string> ListaObservacoes;
        /// <summary>
        /// Like the four setters after it, this is write-only and additive: a non-empty value
        /// appends one labeled entry, so setting it twice leaves two entries.
        /// </summary>
        public string FormaDeEnvio { set { if (!String.IsNullOrEmpty(value)) { ListaObservacoes.Add("Forma de Envio: " + value); } } }

        public string FormaDePagamento { set { if (!String.IsNullOrEmpty(value)) { ListaObservacoes.Add("Forma de Pagamento: " + value); } } }
        public string MeioDePagamento { set { if (!string.IsNullOrEmpty(value)) { ListaObservacoes.Add("Meio de Pagamento: " + value); } } }
        public string BandeiraCartao { set { if (!String.IsNullOrEmpty(value)) { ListaObservacoes.Add("Bandeira do Cartão: " + value); } } }
        public string EntregarPara { set { if (!String.IsNullOrEmpty(value)) { ListaObservacoes.Add("Entregar em nome de: " + value); } } }
        public int QuantidadeParcelas { get; set; }
        /// <summary>
        /// Not created in the constructor, so null until assigned.
        /// </summary>
        public List<Pagamento> Pagamentos { get; set; }
    }

    public class Pagamento
    {
        public DateTime Data { get; set; }

        public int Id { get; set; }
        public string NSU { get; set; }
        public string Descricao { get; set; }

        public decimal Valor { get; set; }
        /// <summary>
        /// Nullable, so a payment may carry no card type.
        /// </summary>
        public TipoCartao? TipoCartao { get; set; }
    }

    public class Comprador
    {
        /// <summary>
        /// All three addresses start as empty Endereco objects, so their fields can be read before
        /// any data is filled in.
        /// </summary>
        public Comprador()
        {
            this.EnderecoDefault = new Endereco();
            this.EnderecoEntrega = new Endereco();
            this.EnderecoPagamento = new Endereco();
        }

        public string Nome { get; set; }

        public TipoPessoa TipoPessoa { get; set; }

        public string CPF { get; set; }
        public string CNPJ { get; set; }

        public string Email { get; set; }

        public string CodigoClienteIntegracao { get; set; }

        public DateTime? DataNascimento { get; set; }

        public Endereco EnderecoDefault { get; set; }

        public Endereco EnderecoEntrega { get; set; }

        public Endereco EnderecoPagamento { get; set; }
        
        /// <summary>
        /// Stored as given; nothing here derives it from CPF or CNPJ.
        /// </summary>
        public string CPFCNPJFormatado { get; set; }
    }

    public class Endereco
    {
        public int Id { get; set; }
        public string Logradouro { get; set; }
        public string Numero { get; set; }
        public string Complemento { get; set; }
        public string Bairro { get; set; }
        public string PontoReferencia { get; set; }
        public string Cidade { get; set; }
        public string CEP { get; set; }
        public string Telefone { get; set; }
        public string Estado { get; set; }
    }

    public class PedidoItem
    {
        public string Nome { get; set; }
        public string CodigoIntegracao { get; set; }

        public string SKU { get; set; }

        /// <summary>
        /// Decimal, so fractional quantities can be held.
        /// </summary>
        public decimal Quantidade { get; set; }

        public decimal Preco { get; set; }

        public decimal PrecoTabela { get; set; }
        public decimal DescontoPercentual { get; set; }

        public string ObservacoesNF { get; set; }
        public string CodigoTabelaIntegracao { get; set; }
        public bool ProdutoVariante { get; set; }
        public int CodProdutos { get; set; }
        public int CodProdutosGradeTipo { get; set; }
        public string CodigoIntegracaoProdutoPai { get; set; }
    }
}
