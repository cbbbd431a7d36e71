/*
 * Plain data holders with no logic: MV_RetencaoClientesRetorno pairs a list of per-client
 * MV_RetencaoClientes rows with a list of MV_RetencaoClientesResumo rows, and
 * MV_RetencaoClientesPeriodo carries one decimal Valor per client.
 */
using System.Collections.Generic;
using System.Web;

namespace Jalritor.ERP.Dominio.Relatorios.RetencaoClientes.ModelView
{
    public class MV_RetencaoClientesRetorno
    {
        /// <summary>
        /// Neither list is initialized here, so each stays null until a caller assigns it.
        /// </summary>
        public List<MV_RetencaoClientes> ListaRetencaoClientes { get; set; }
        public List<MV_RetencaoClientesResumo> ListaRetencaoClienteResumo { get; set; }            
    }

    public class MV_RetencaoClientesPeriodo
    {
        public int CodClientes { get; set; }
        public string DescricaoCliente { get; set; }
        public int CodClientesGrupoEconomico { get; set; }
        public string DescricaoClienteGrupoEconomico { get; set; }
        public decimal Valor { get; set; }
    }

    public class MV_RetencaoClientesResumo
    {
        public string Situacao { get; set; }
        public decimal TotalVendas { get; set; }
        public decimal QuantidadeVendas { get; set; }
        public decimal Percentual {get;set;}
    }

    public class MV_RetencaoClientes
    {
        public int CodClientes { get; set; }
        public string DescricaoClientes { get; set; }
        public decimal TotalVendasPeriodo1 { get; set; }
        public decimal TotalVendasPeriodo2 { get; set; }
        /// <summary>
        /// Situacao is a free string, and nothing here ties its values to the summary rows'
        /// Situacao.
        /// </summary>
        public string Situacao { get; set; }
    }
}
