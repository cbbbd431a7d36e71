/*
 * Groups the criteria for searching ICMS rules. Multi-value criteria such as companies, UFs, NCM
 * and CEST are lists, and single-value criteria are plain strings or ints. The constructor creates
 * every list empty, so callers can Add items and test Count without null checks.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Empresas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NaturezaOperacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.ProdutosCategoriaFiscal.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Clientes.Entidades;



namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Entidades
{
    public class FiltrosRegrasICMS
    {
        /// <summary>
        /// All seven list properties start as empty lists. Their setters are public, so a caller
        /// can still replace any of them with null.
        /// </summary>
        public FiltrosRegrasICMS()
        {
            CodEmpresas = new List<int>();
            CodNaturezas = new List<int>();
            UF = new List<string>();
            NCM = new List<string>();
            CEST = new List<string>();
            CodProdutosCategoriasFiscais = new List<int>();
            CodClientes = new List<int>();
        }
        public List<int> CodEmpresas { get; set; }
        public List<int> CodNaturezas { get; set; }
        public string Descricao { get; set; }
        public string CFOP { get; set; }
        public List<int> CodClientes { get; set; }
        /// <summary>
        /// These int criteria are not nullable and default to 0, so an unset value cannot be told
        /// apart from an explicit 0.
        /// </summary>
        public int CodInscricaoEstadual { get; set; }
        public int CodTipoPessoa { get; set; }
        public int CodRegime { get; set; }
        public int CodClientesAtividadeFiscal { get; set; }
        public List<string> UF { get; set; }
        public int CodProdutos { get; set; }
        public List<string> NCM { get; set; }
        public List<string> CEST { get; set; }
        public string Situacao { get; set; }
        public List<int> CodProdutosCategoriasFiscais { get; set; }
    }
}
