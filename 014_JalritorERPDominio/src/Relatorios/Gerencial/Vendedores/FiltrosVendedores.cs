using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendedores
{
    /// <summary>
    /// Filter of the salespeople panel: companies (none: every company the user may see, filled
    /// in by the panel), the issue period, the managers whose salespeople are shown (none: all),
    /// the clients' kind of person for the portfolio, and which cost the margin takes.
    /// </summary>
    public class FiltrosVendedores
    {
        public List<int> CodEmpresas { get; set; } = new List<int>();
        public List<string> Empresas { get; set; } = new List<string>();
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public List<int> CodGerentes { get; set; } = new List<int>();
        public List<string> Gerentes { get; set; } = new List<string>();
        public TipoPessoa TipoPessoa { get; set; }
        public TipoCusto TipoCusto { get; set; } = TipoCusto.CustoMedioNota;
    }
}
