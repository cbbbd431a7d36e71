/*
 * Holds the report's filter inputs. Codes, the contract number, the crop year and the dates
 * restrict the rows, while the name fields Empresas, Cliente, Produto and Forma only label the
 * captions. Zero codes and null dates leave a filter out. A null or empty CodEmpresas falls back
 * to the companies from the permission query.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ContratosVendaRentabilidade
{
    public class FiltrosContratosVendaRentabilidade
    {
        public List<int> CodEmpresas { get; set; }
        public List<string> Empresas { get; set; }

        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }

        public int CodContratosGraos { get; set; }
        public int CodContratosGraosCPRFormas { get; set; }
        public string Forma { get; set; }
        public string Numero { get; set; }

        public int Safra { get; set; }

        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        public Jalritor.Util.TipoData TipoData { get; set; }

        public Jalritor.Util.ModoImpressao ModoImpressao { get; set; }
    }
}
