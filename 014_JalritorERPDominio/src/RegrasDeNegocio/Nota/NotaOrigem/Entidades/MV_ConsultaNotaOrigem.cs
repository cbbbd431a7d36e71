/*
 * Result row of an origin-note lookup. It repeats the filter's company, supplier, Safra and Tipo
 * values alongside the note's number, client, accounting value, issue date and quantity.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaOrigem.Entidades
{
    public class MV_ConsultaNotaOrigem
    {
        public int CodNota { get; set; }
        public int CodCliente { get; set; }
        public long NumeroNota { get; set; }
        public string Cliente { get; set; }
        public decimal ValorContabil { get; set; }
        public DateTime DataEmissao { get; set; }
        public int CodEmpresa { get; set; }
        public int CodFornecedor { get; set; }
        /// <summary>
        /// Boolean, unlike the integer Tipo.
        /// </summary>
        public bool TipoNota { get; set; }
        public int Tipo { get; set; }
        public int Safra { get; set; }
        public decimal Quantidade { get; set; }
    }
}
