/*
 * Holds the criteria for filtering document-sending rules: a status string, single codes for
 * company, operation nature, client, product and product group, and a list of codes for each of
 * those five.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Entidades
{
    public class FiltrosRegrasEnvioDocumentos
    {
        /// <summary>
        /// The five lists start empty rather than null, so callers can Add codes right away. The
        /// setters can still replace them with null.
        /// </summary>
        public FiltrosRegrasEnvioDocumentos()
        {
            CodEmpresas = new List<int>();
            CodNaturezas = new List<int>();
            CodClientes = new List<int>();
            CodProdutos = new List<int>();
            CodProdutosGrupos = new List<int>();
        }

        public string Situacao { get; set; }

        public int CodEmpresa { get; set; }

        public int CodNaturezaOperacao { get; set; }

        public int CodCliente { get; set; }

        public int CodProduto { get; set; }

        public int CodProdutosGrupo { get; set; }


        public List<int> CodEmpresas { get; set; }

        public List<int> CodNaturezas { get; set; }

        public List<int> CodClientes { get; set; }

        public List<int> CodProdutos { get; set; }

        public List<int> CodProdutosGrupos { get; set; }
    }
}
