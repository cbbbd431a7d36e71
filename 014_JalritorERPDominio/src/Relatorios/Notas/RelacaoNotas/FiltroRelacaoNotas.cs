using System;
using System.Collections.Generic;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Notas.RelacaoNotas
{
    /// <summary>
    /// The filter of the invoices-by-carrier report: codes the query filters on and, beside them,
    /// the names printed in the report's filter lines. The lists start empty (empty: all).
    /// Tipo 0 is entries, 1 exits, 3 both.
    /// </summary>
    [Serializable]
    public class FiltroRelacaoNotas
    {
        public List<int> CodEmpresas { get; set; } = new List<int>();
        public List<string> Empresas { get; set; } = new List<string>();
        public List<int> CodClientes { get; set; } = new List<int>();
        public List<string> Clientes { get; set; } = new List<string>();
        public List<int> CodNaturezaOperacao { get; set; } = new List<int>();
        public List<string> NaturezaOperacao { get; set; } = new List<string>();
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        public int CodVendedores { get; set; }
        public string Vendedores { get; set; }
        public int CodUsuarios { get; set; }
        public string Usuarios { get; set; }
        public int CodTransportador { get; set; }
        public string Transportador { get; set; }
        public string PlacaTransportador { get; set; }
        public long NumeroNota { get; set; }
        public string Serie { get; set; }
        public int Tipo { get; set; }
        public int CodClientesEnderecosEntregaRetirada { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
    }
}
