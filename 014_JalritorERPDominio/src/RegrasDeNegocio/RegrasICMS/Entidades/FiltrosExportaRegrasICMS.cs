/*
 * Groups the criteria for exporting ICMS rules, with multi-valued filters as lists and
 * single-valued ones as scalars.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Util;
using System.Runtime.ExceptionServices;
using Jalritor.Impostos;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Entidades
{
    public class FiltrosExportaRegrasICMS
    {
        /// <summary>
        /// Every list starts empty rather than null, so callers can add codes or strings without
        /// creating the list first; scalar ints start at 0 and strings at null.
        /// </summary>
        public FiltrosExportaRegrasICMS()
        {
            this.CodEmpresas = new List<int>();
            this.CodNaturezaOperacao = new List<int>();
            this.UF = new List<string>();
            this.NCMs = new List<string>();
            this.CESTs = new List<string>();
            this.CodProdutosCategoriasFiscais = new List<int>();
            this.CodClientes = new List<int>();
        }

        public List<int> CodEmpresas { get; set; }
       
        public List<int> CodNaturezaOperacao { get; set; }

        public string CFOP { get; set; }

        public List<int> CodClientes { get; set; }

        /// <summary>
        /// A single value rather than a list, defaulting to 0.
        /// </summary>
        public int CodInscricaoEstadual { get; set; }

        public string TipoPessoa { get; set; }

        public string Regime { get; set; }

        public string TipoAtividade { get; set; }

        public List<string> UF { get; set; }

        /// <summary>
        /// A single product code, not a list like the other code filters; it defaults to 0.
        /// </summary>
        public int CodProdutos { get; set; }

        public List<string> NCMs { get; set; }

        public List<string> CESTs { get; set; }

        public List<int> CodProdutosCategoriasFiscais { get; set; }

        public string Situacao { get; set; }
    }
}
