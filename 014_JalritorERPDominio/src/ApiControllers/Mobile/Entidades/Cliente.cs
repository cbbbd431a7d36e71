/*
 * Carries a customer to the mobile app as plain settable properties with no behaviour: who the
 * customer is, which roles it has, its address, its contacts, its commercial terms and its credit
 * data.
 */
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.ApiControllers.Entidades;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A customer as the mobile app reads it. The routes' versions fill different members: v1
    /// names the customer and carrier flags EhCliente and Transportador with one phone, later
    /// versions IsCliente/IsTransportador with the phone list and the commercial terms.
    /// </summary>
    public class Cliente
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string NomeFantasia { get; set; }
        public string CPF_CNPJ { get; set; }
        public bool TipoPessoa { get; set; }
        public bool Ativo { get; set; }
        public bool Bloqueado { get; set; }
        public bool EhCliente { get; set; }
        public bool Transportador { get; set; }
        public bool IsCliente { get; set; }
        public bool IsTransportador { get; set; }
        public bool IsFuncionario { get; set; }
        public bool IsFornecedor { get; set; }
        public bool PossuiAcesso { get; set; }
        public int CodBanco { get; set; }
        public int CodCidade { get; set; }
        public int CodCondicao { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public int CodProdPrecoTipo { get; set; }
        public int CodProdPrecoTipoMinimo { get; set; }
        public int CodFuncionario { get; set; }
        public int FormaPagamento { get; set; }
        public int CodClienteCategoria { get; set; }
        public int CodClienteGrupoEconomico { get; set; }
        public int CodClienteCanal { get; set; }
        public int CodClientesAtividadeFiscal { get; set; }
        public int CodClientesSituacao { get; set; }
        public int CodAtividades { get; set; }
        public string Endereco { get; set; }
        public string Numero { get; set; }
        public string Complemento { get; set; }
        public string Bairro { get; set; }
        public string CEP { get; set; }
        public string InscricaoEstadual { get; set; }
        public string Contato { get; set; }
        public string Telefone { get; set; }
        public List<Telefones> Telefones { get; set; }
        /// <summary>
        /// Email and EmailNfe each hold a single address. Emails holds the customer's e-mails as
        /// ClienteEmail records, each with its kind.
        /// </summary>
        public string Email { get; set; }
        public string EmailNfe { get; set; }
        public List<ClienteEmail> Emails { get; set; }
        /// <summary>
        /// Observacoes is a list of strings, so a customer can carry several separate notes.
        /// </summary>
        public List<string> Observacoes { get; set; }
        public decimal PontosFidelidade { get; set; }
        /// <summary>
        /// Latitude and Longitude are nullable, so a customer may come with no position. They are
        /// decimal here, while VisitaImagem uses double.
        /// </summary>
        public decimal? Latitude { get; set; }
        public decimal? Longitude { get; set; }
        public string CREA { get; set; }
        public string Renasem { get; set; }
        public int OptantePeloSimples { get; set; }
        /// <summary>
        /// DataNascimento and DataUltimaAlteracao are nullable, so either may be absent.
        /// </summary>
        public DateTime? DataNascimento { get; set; }
        public DateTime? DataUltimaAlteracao { get; set; }
        /// <summary>
        /// LimiteCredito goes with ValidadeLimiteCredito, which is nullable and so may carry no
        /// expiry date.
        /// </summary>
        public decimal LimiteCredito { get; set; }
        public DateTime? ValidadeLimiteCredito { get; set; }
        /// <summary>
        /// The day count for tolerating overdue titles comes with TipoDiasToleranciaAtrasoTitulos,
        /// a separate integer read alongside it.
        /// </summary>
        public int DiasToleranciaAtrasoTitulos { get; set; }
        public int TipoDiasToleranciaAtrasoTitulos { get; set; }
        /// <summary>
        /// TipoFrete uses the shared Jalritor.Util.ModalidadeDeFrete type and is nullable, so a
        /// customer may have no freight mode.
        /// </summary>
        public Jalritor.Util.ModalidadeDeFrete? TipoFrete { get; set; }
        /// <summary>
        /// PrazoMaximo is nullable, so the customer may carry no maximum term.
        /// </summary>
        public int? PrazoMaximo { get; set; }
        public decimal ValorFrete { get; set; }
        public decimal PercentualDescontoFinanceiro { get; set; }
        public bool BloquearAlteracaoTabelaPrecoAPP { get; set; }
    }
}
