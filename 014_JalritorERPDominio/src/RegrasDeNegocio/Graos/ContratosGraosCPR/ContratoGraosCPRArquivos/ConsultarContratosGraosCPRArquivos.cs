/*
 * Reads the files attached to one grain CPR contract, sorted by description, paged through the
 * shared pagination helper, and given an icon chosen from each file name. A second method looks up
 * one attachment's stored file name by its key.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraosCPR.ContratoGraosCPRArquivos {

    using System.Collections.Generic;
    using System.Linq;
    using System.Web;
    using System.Web.UI.WebControls;

    using Repositorio;
    using Repositorio.ModelERP;
    using Util;
    using Util.UI;
    using Entidades;

    public class ConsultarContratosGraosCPRArquivos {

        #region Propriedades

        private DataBaseEntities db;

        #endregion

        #region Construtors

        public ConsultarContratosGraosCPRArquivos(DataBaseEntities db = null) {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        #endregion

        #region Carregar

        /// <summary>
        /// Returns only the requested page; the full count of the contract's files comes back in
        /// totalRecords.
        /// </summary>
        public List<MV_ContratosGraosCPRArquivos> CarregarDados(int codContratosGraosCPR, int page, int pageSize, out int totalRecords, SortDirection direcaoOrdem = SortDirection.Descending) {
            var arquivos = db.TAB_ContratosGraosCPRArquivos
                .Where(arq => arq.CodContratosGraosCPR == codContratosGraosCPR)
                .Select(arq => new MV_ContratosGraosCPRArquivos() {
                    Cod = arq.Cod,
                    Descricao = arq.Descricao,
                    Arquivo = arq.Arquivo
                });

            // Ordering is applied before paging so page boundaries follow description order.
            if (direcaoOrdem == SortDirection.Ascending)
                arquivos = arquivos.OrderBy(x => x.Descricao);
            else
                arquivos = arquivos.OrderByDescending(x => x.Descricao);

            Paginacao<MV_ContratosGraosCPRArquivos>.Dados resultado = new Paginacao<MV_ContratosGraosCPRArquivos>().MontaQuery(arquivos, page, pageSize);

            var dados = resultado.Query.ToList();
            totalRecords = resultado.QuantidadeRegistros;
            
            var prtCliente = new PathCliente(db.SessionUser.CodigoCliente);
            string pathArquivo = prtCliente.ContratosGraosCPRFolder(codContratosGraosCPR);
            pathArquivo = HttpContext.Current.Request.MapPath(pathArquivo);

            // Icons are set only on the materialized page, after the database query has run.
            foreach (var item in dados) {    
                item.Icone = ArquivosHelper.RetornaIconeArquivo(item.Arquivo, "font-22");
            }

            return dados;
        }

        #endregion

        /// <summary>
        /// Returns the Arquivo column (the stored file name), not the description, or null when no
        /// attachment has that key.
        /// </summary>
        public string RetornaDescricaoArquivo(int codContratosGraosCPRArquivos) {
            return db.TAB_ContratosGraosCPRArquivos.Where(arq => arq.Cod == codContratosGraosCPRArquivos).Select(arq => arq.Arquivo).FirstOrDefault();
        }
    }
}
