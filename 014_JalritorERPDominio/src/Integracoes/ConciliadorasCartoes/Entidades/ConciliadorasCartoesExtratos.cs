/*
 * Defines the data shapes used by the card reconciliation integrations.
 * ConciliadorasCartoesExtratos is the normalized extract record that the Getnet parser fills. The
 * nested enums name the provider and whether an entry is a credit or a debit. Two internal types
 * carry title codes, balances and card identifiers next to extract codes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades
{
    /// <summary>
    /// One settled installment of a card sale. Values are in currency units, and ValorBruto minus
    /// the fee gives ValorLiquido in the Getnet parser.
    /// </summary>
    public class ConciliadorasCartoesExtratos
    {
        public Enumerados.TipoOperacao TipoOperacao { get; set; }
        public Enumerados.ConciliadoraCartao ConciliadoraCartao { get; set; }
        public string IDTransacaoCartao { get; set; }
        public string NSUCartao { get; set; }
        public string CNPJEmpresa { get; set; }
        /// <summary>
        /// Parcela and TotalParcelas are bytes, so installment numbers are limited to 0–255.
        /// </summary>
        public byte Parcela { get; set; }
        public byte TotalParcelas { get; set; }
        public decimal ValorBruto { get; set; }
        /// <summary>
        /// Fee and advance amounts are nullable, so a zero fee can be told apart from a fee that
        /// was not provided.
        /// </summary>
        public decimal? ValorTaxa { get; set; }
        public decimal? ValorAntecipacao { get; set; }
        public decimal ValorLiquido { get; set; }
        public DateTime? DataVenda { get; set; }
        public DateTime? DataPagamento { get; set; }
    }

    public class Enumerados
    {
        public Enumerados()
        {
        }

        public enum ConciliadoraCartao
        {
            /// <summary>
            /// Nenhuma and NA share the value 0. They compare equal, and a stored 0 cannot tell
            /// which name was meant.
            /// </summary>
            Nenhuma = 0,
            NA = 0,
            /// <summary>
            /// Description holds the display name. ModulosHelper ties a provider to a menu module,
            /// and Getnet and Banrisul carry no module attribute.
            /// </summary>
            [Description("Boa Vista")]
            [Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes.ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.C13_C15_7_BoaVista)]
            BoaVista = 1,
            [Description("Conciltec")]
            [Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes.ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.C13_C15_6_Conciltec)]
            Conciltec = 2,
            [Description("Getnet")]
            Getnet = 3,
            [Description("Banrisul")]
            Banrisul = 4,
            [Description("Stone")]
            [Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes.ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.C13_C15_10_Stone)]
            Stone = 5,
        }

        /// <summary>
        /// Credit or debit direction of an extract entry. The Getnet parser sets it from a "+" sign
        /// character.
        /// </summary>
        public enum TipoOperacao
        {
            Nenhum = 0,
            [Description("Crédito")] Credito = 1,
            [Description("Débito")] Debito = 2,
        }
    }

    /// <summary>
    /// Links an extract entry code to a financial title code, with the amount, bank and date for
    /// the receipt.
    /// </summary>
    class TitulosConciliacaoCartoes
    {
        public int CodConciliadorasCartoesExtratos { get; set; }
        public int CodFinanceiroTitulos { get; set; }
        public decimal Saldo { get; set; }
        public decimal VariacaoNegativa { get; set; }
        public int CodBancosRecebimento { get; set; }
        public DateTime DataRecebimento { get; set; }
        public string HistoricoComplementar { get; set; }
    }

    /// <summary>
    /// Title data with card identifiers, used to compare titles against extract entries by
    /// transaction ID, NSU and installment.
    /// </summary>
    class TitulosConsulta
    {
        public int Cod { get; set; }
        public decimal Saldo { get; set; }
        public List<int> CodEmpresas { get; set; }
        public DateTime DataEmissao { get; set; }
        public string IDTransacaoCartao { get; set; }
        public string NSUCartao { get; set; }
        public int ParcelaCartao { get; set; }
        public int TotalParcelasCartao { get; set; }
    }
}
