/*
 * A flat, logic-free row of the card reconciliation grid, holding identifiers, card brand and
 * type, instalment position, dates and amounts as settable properties.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Entidades
{
public class ConciliacaoCartoesGrid
{
    public int Cod { get; set; }
    public string Numero { get; set; }
    public string Bandeira { get; set; }
    public string TipoCartao { get; set; }
    public string IDCartao { get; set; }
    /// <summary>
    /// Stored as byte, so instalment numbers are limited to 0–255.
    /// </summary>
    public byte ParcelaCartao { get; set; }
    public byte TotalParcelasCartao { get; set; }
    public string Parcela { get; set; }
    /// <summary>
    /// Nullable, unlike DataProgramacao, so a row may lack an issue date but always has a schedule
    /// date.
    /// </summary>
    public DateTime? DataEmissao { get; set; }
    public DateTime DataProgramacao { get; set; }
    public decimal ValorParcela { get; set; }
    public decimal ValorTaxaCartao { get; set; }
    public decimal ValorLiquido { get; set; }
    public decimal Saldo { get; set; }
}
}
