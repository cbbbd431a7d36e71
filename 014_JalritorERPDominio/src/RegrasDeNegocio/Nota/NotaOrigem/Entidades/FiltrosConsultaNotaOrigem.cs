/*
 * Criteria for an origin-note lookup. Every scalar field is non-nullable, so an unset one holds 0,
 * false or DateTime.MinValue rather than null.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaOrigem.Entidades
{
    public class FiltrosConsultaNotaOrigem
    {
        public FiltrosConsultaNotaOrigem()
        {
            // Starts empty so callers can Add product keys at once.
            Produtos = new List<int>();
        }

        public int CodEmpresa { get; set; }
        public int CodFornecedor { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public List<int> Produtos { get; set; }
        public long NumeroNota { get; set; }
        public bool SomenteNotaEntrada { get; set; }
        public int Safra { get; set; }
        public int Tipo { get; set; }
    }
}
