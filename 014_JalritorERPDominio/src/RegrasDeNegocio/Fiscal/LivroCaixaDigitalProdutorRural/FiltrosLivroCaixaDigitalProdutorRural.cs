using System;
using System.Collections.Generic;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.LivroCaixaDigitalProdutorRural
{
    /// <summary>
    /// Filters of the rural producer's digital cash book: the properties (companies), the
    /// taxpayer (a client), the period and the banks whose entries make the book.
    /// </summary>
    public class FiltrosLivroCaixaDigitalProdutorRural
    {
        public FiltrosLivroCaixaDigitalProdutorRural()
        {
            CodEmpresas = new List<int>();
            Empresas = new List<string>();
            CodBancos = new List<int>();
            Bancos = new List<string>();
        }

        //--Combo Empresa (the rural properties; none: every company)
        public List<int> CodEmpresas { get; set; }
        public List<string> Empresas { get; set; }
        //--Contribuinte
        public int CodClientes { get; set; }
        public string NomeClientes { get; set; }
        // Periodo
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        //--Combo Bancos (none: every bank)
        public List<int> CodBancos { get; set; }
        public List<string> Bancos { get; set; }
        //--Modo de Impressão
        public ModoImpressao ModoImpressao { get; set; }
    }
}
