/*
 * Sale note data for the order integration. The caller fills the plain properties, and the
 * read-only *Integracao properties turn them into the forms Metodos.Vendas writes into the JSON
 * order. Money values become integers through a text-and-digits conversion, unset dates fall back
 * to the current time, and phones are split into mobile and other by type code.
 */
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Linq;

// Com base nessa documentação:
// https://giveroiv2store.docs.apiary.io/#reference/pedidos

namespace Jalritor.Integracoes.Giver.Entidades
{
    public class Nota
    {
        /// <summary>
        /// Creates the nested objects and lists up front, so building the order can read Cliente,
        /// Vendedor, FormasPagamentos and Itens without null checks unless a caller sets them to
        /// null.
        /// </summary>
        public Nota()
        {
            Cliente = new Cliente();
            Vendedor = new Vendedor();
            FormasPagamentos = new List<Pagamento>();
            Itens = new List<Item>();
        }

        public int Cod { get; set; }
        public long NumeroNota { get; set; }
        public string Serie { get; set; }
        /// <summary>
        /// When not blank, this becomes the order identifier; otherwise Metodos.Vendas builds one
        /// from NumeroNota, Serie and DataEmissao.
        /// </summary>
        public string NFeID { get; set; }
        public string EmpresaCPFCNPJ { get; set; }
        public DateTime DataEmissao { get; set; }
        public decimal ValorContabil { get; set; }
        /// <summary>
        /// Formats the amount with 2 decimals and '.' as the separator, keeps only the digits and
        /// converts them to int. For 12.34 the digits are 1234, so the result counts hundredths.
        /// </summary>
        public int ValorContabilIntegracao { get => ConversorHelper.Int(TextoHelper.SomenteNumeros(FormatHelper.ValorDecimalToString(ValorContabil, 2, '.').ToString())); }
        /// <summary>
        /// Metodos.Vendas maps "N" to status_id 25 and any other value to 23; the value must not be
        /// null, because Equals is called on it.
        /// </summary>
        public string Situacao { get; set; }
        /// <summary>
        /// Set to true for every note in the batch, and only after the whole post returns without
        /// an exception.
        /// </summary>
        public bool IntegradaGiver { get; set; }
        public Cliente Cliente { get; set; }
        public Vendedor Vendedor { get; set; }
        public List<Pagamento> FormasPagamentos { get; set; }
        public List<Item> Itens { get; set; }
        /// <summary>
        /// When true, the note value is sent as product_return and total_amount is 0.
        /// </summary>
        public bool Devolucao { get; set; }
    }

    public class Item
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string Referencia { get; set; }
        public string Marca { get; set; }
        public string Grupo { get; set; }
        public string Unidade { get; set; }
        public decimal Quantidade { get; set; }
        /// <summary>
        /// Quantity goes straight through ConversorHelper.Int, not through the two-decimal digit
        /// path used for prices.
        /// </summary>
        public int QuantidadeIntegracao { get => ConversorHelper.Int(Quantidade); }
        public decimal PrecoTabela { get; set; }
        public int PrecoTabelaIntegracao { get => ConversorHelper.Int(TextoHelper.SomenteNumeros(FormatHelper.ValorDecimalToString(PrecoTabela, 2, '.').ToString())); }
        public decimal ValorUnitario { get; set; }
        public int ValorUnitarioIntegracao { get => ConversorHelper.Int(TextoHelper.SomenteNumeros(FormatHelper.ValorDecimalToString(ValorUnitario, 2, '.').ToString())); }
        public DateTime DataCadastro { get; set; }
        /// <summary>
        /// An unset date (DateTime.MinValue) is replaced by the current time. The pattern writes
        /// the clock time followed by the literal text .000Z, so milliseconds are always 000.
        /// </summary>
        public string DataCadastroIntegracao { get => DataCadastro == DateTime.MinValue ? DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss.000Z") : DataCadastro.ToString("yyyy-MM-ddTHH:mm:ss.000Z"); }
        public DateTime DataUltimaAlteracao { get; set; }
        public string DataUltimaAlteracaoIntegracao { get => DataUltimaAlteracao == DateTime.MinValue ? DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss.000Z") : DataUltimaAlteracao.ToString("yyyy-MM-ddTHH:mm:ss.000Z"); }
    }

    public class Cliente
    {
        public Cliente()
        {
            Telefones = new List<ClienteTelefone>();
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string CPFCNPJ { get; set; }
        public string Email { get; set; }
        public string Sexo { get; set; }
        public DateTime DataNascimento { get; set; }
        public string DataNascimentoIntegracao { get => DataNascimento == DateTime.MinValue ? DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss.000Z") : DataNascimento.ToString("yyyy-MM-ddTHH:mm:ss.000Z"); }
        public string Endereco { get; set; }
        public string EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string EnderecoBairro { get; set; }
        public string EnderecoCidade { get; set; }
        public string EnderecoEstado { get; set; }
        public string EnderecoCEP { get; set; }
        public DateTime DataCadastro { get; set; }
        public string DataCadastroIntegracao { get => DataCadastro == DateTime.MinValue ? DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss.000Z") : DataCadastro.ToString("yyyy-MM-ddTHH:mm:ss.000Z"); }
        public bool ConsumidorFinal { get; set; }
        public List<ClienteTelefone> Telefones { get; set; }
        /// <summary>
        /// Takes the Descricao of the first phone whose type code is neither 3 nor 5 and keeps only
        /// its digits; types 3 and 5 feed TelefoneCelular instead.
        /// </summary>
        public string TelefoneComercial { get => TextoHelper.SomenteNumeros(Telefones.Where(x => x.CodTelefonesTipos != 3 && x.CodTelefonesTipos != 5).Select(x => x.Descricao).FirstOrDefault()); }
        public string TelefoneCelular { get => TextoHelper.SomenteNumeros(Telefones.Where(x => x.CodTelefonesTipos == 3 || x.CodTelefonesTipos == 5).Select(x => x.Descricao).FirstOrDefault()); }
    }

    public class ClienteTelefone
    {
        public int CodTelefonesTipos { get; set; }
        public string Descricao { get; set; }
    }

    public class Vendedor
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public bool Ativo { get; set; }
        public string CPFCNPJ { get; set; }
    }

    public class Pagamento
    {
        public int Tipo { get; set; }
        public string Descricao { get; set; }
        public decimal Valor { get; set; }
        public int ValorIntegracao { get => ConversorHelper.Int(TextoHelper.SomenteNumeros(FormatHelper.ValorDecimalToString(Valor, 2, '.').ToString())); }
    }
}
