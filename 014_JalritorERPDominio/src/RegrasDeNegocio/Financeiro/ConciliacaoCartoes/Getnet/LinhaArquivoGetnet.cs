/*
 * One line read from a Getnet payment file, holding transaction id, instalment position, dates,
 * operation, gross, fee and net amounts, plus a flag.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Getnet
{
public class LinhaArquivoGetnet
{
    public string IdTransacao { get; set; }
    /// <summary>
    /// Byte-typed like the grid row's instalment fields, so values range 0–255.
    /// </summary>
    public byte Parcela { get; set; }
    public byte TotalParcelas { get; set; }
    public DateTime DataPagamento { get; set; }
    public DateTime? DataEmissao { get; set; }
    public string Operacao { get; set; }
    public decimal ValorTaxa { get; set; }
    public decimal ValorLiquido { get; set; }
    public decimal ValorBruto { get; set; }
    public bool PossuiRegistro { get; set; }
}
}
