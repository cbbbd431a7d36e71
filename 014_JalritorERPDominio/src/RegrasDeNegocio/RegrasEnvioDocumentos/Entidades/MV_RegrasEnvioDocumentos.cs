/*
 * Carries one document-sending rule between the business layer and its callers. It holds the
 * rule's code, description and flags, and single codes plus text fields for companies, natures,
 * clients, products and product groups. It also holds child collections for each of those and for
 * files. The child item types are the same ones the per-dimension query and save classes use, such
 * as the natures query that fills a list of MV_NaturezasOperacaoRegrasEnvioDocumentos.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Arquivos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Clientes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Empresas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.NaturezasOperacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.ProdutosGrupos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Produtos.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Entidades
{
    public class MV_RegrasEnvioDocumentos
    {
        /// <summary>
        /// Five of the six child lists start empty, so they can be added to or enumerated without a
        /// null check. ArquivosRegrasEnvioDocumentos is not set here and stays null until a caller
        /// assigns it.
        /// </summary>
        public MV_RegrasEnvioDocumentos()
        {
            EmpresasRegrasEnvioDocumentos = new List<MV_EmpresasRegrasEnvioDocumentos>();
            NaturezasRegrasEnvioDocumentos = new List<MV_NaturezasOperacaoRegrasEnvioDocumentos>();
            ClientesRegrasEnvioDocumentos = new List<MV_ClientesRegrasEnvioDocumentos>();
            ProdutosRegrasEnvioDocumentos = new List<MV_ProdutosRegrasEnvioDocumentos>();
            ProdutosGruposRegrasEnvioDocumentos = new List<MV_ProdutosGruposRegrasEnvioDocumentos>();
        }

        public bool Ativo { get; set; }

        public int Cod { get; set; }

        /// <summary>
        /// These are single int codes, unlike the List&lt;int&gt; fields of the same names in
        /// FiltrosRegrasEnvioDocumentos.
        /// </summary>
        public int CodEmpresas { get; set ; }

        public int CodNaturezaOperacao { get; set; }

        public int CodClientes { get; set; }

        public int CodProdutos { get; set; }

        public int CodProdutosGrupos { get; set; }

        public string Descricao { get; set; }

        public bool Edit { get; set; }

        public bool EnviarEmail { get; set; }

        /// <summary>
        /// Text counterparts of the child lists, kept as strings beside the typed collections
        /// below.
        /// </summary>
        public string Empresas { get; set; }

        public string Naturezas { get; set; }

        public string Clientes { get; set; }

        public string Produtos { get; set; }

        public string ProdutosGrupos { get; set; }

        // Lista de arquivos
        public List<MV_ArquivosRegrasEnvioDocumentos> ArquivosRegrasEnvioDocumentos { get; set; }

        // Lista com empresas
        public List<MV_EmpresasRegrasEnvioDocumentos> EmpresasRegrasEnvioDocumentos { get; set; }

        // Lista com naturezas de operação
        public List<MV_NaturezasOperacaoRegrasEnvioDocumentos> NaturezasRegrasEnvioDocumentos { get; set; }

        // Lista com clientes
        public List<MV_ClientesRegrasEnvioDocumentos> ClientesRegrasEnvioDocumentos { get; set; }

        // Lista com produtos
        public List<MV_ProdutosRegrasEnvioDocumentos> ProdutosRegrasEnvioDocumentos { get; set; }

        // Lista com produtos grupos
        public List<MV_ProdutosGruposRegrasEnvioDocumentos> ProdutosGruposRegrasEnvioDocumentos { get; set; }
    }
}
