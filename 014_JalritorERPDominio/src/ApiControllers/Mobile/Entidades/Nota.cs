/*
 * Internal invoice record with its items, payment entries, signatures and files held as lists,
 * plus the public NotaFormaPagamento entry type that points back to it through CodNota.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    class Nota
    {
        /// <summary>
        /// Static, so it belongs to the type and is not serialized with a Nota instance.
        /// </summary>
        internal static string SituacaoNormal = "N";

        public int Cod { get; set; }
        public int CodCliente { get; set; }
        public int CodFuncionario { get; set; }
        /// <summary>
        /// A long, unlike the int codes, so numbers beyond the int range still fit.
        /// </summary>
        public long Numero  { get; set; }

        public DateTime DataEmissao { get; set; }
        public decimal ValorTotal { get; set; }
        /// <summary>
        /// The item, payment, signature and file lists are all null until assigned.
        /// </summary>
        public List<NotaItem> Itens { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public List<NotaFormaPagamento> FormasPagamento { get; set; }
        public string NFeID { get; set; }
        public string NFeProtocoloEnvio { get; set; }
        public bool EmiteDuplicata { get; set; }
        public bool EmiteReceituario { get; set; }
        public int CodEmpresa { get; set; }
        public List<NotaAssinatura> Assinaturas { get; set; }
        public List<NotaArquivo> Arquivos { get; set; }
    }

    public class NotaFormaPagamento
    {
        public int Cod { get; set; }
        public int CodNota { get; set; }
        public string FormaPagamento { get; set; }
        public string Boleto { get; set; }
        public DateTime Data { get; set; }
        public string NumeroBanco { get; set; }
        public string Banco { get; set; }
        public string BandeiraCartao { get; set; }
        public decimal Valor { get; set; }
    }
}
