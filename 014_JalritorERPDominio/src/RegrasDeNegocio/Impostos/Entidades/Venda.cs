/*
 * Groups a sale's company, client, registration and operation-nature keys with global discount,
 * surcharge and freight values and its ItemVenda lines.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades
{
    using System.Collections.Generic;
    
    public class Venda
    {
        public int CodEmpresas { get; set; }

        public int CodClientes { get; set; }

        public int CodClientesInscricoes { get; set; }

        public int CodNaturezaOperacao { get; set; }

        public decimal valorDescontoGlobal { get; set; }

        public decimal valorAcrescimoGlobal { get; set; }

        public decimal valorFreteGlobal { get; set; }

        /// <summary>
        /// Not initialized, so it stays null until a caller assigns a list.
        /// </summary>
        public List<ItemVenda> ItensVenda { get; set; }
    }
}
