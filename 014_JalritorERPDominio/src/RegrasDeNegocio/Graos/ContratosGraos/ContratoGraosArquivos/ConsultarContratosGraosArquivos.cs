/*
 * Lists the files attached to one grain contract a page at a time, and looks up one file's stored
 * name. CarregarDados filters TAB_ContratosGraosArquivos by contract and orders it by Descricao.
 * It then hands the query to Paginacao for paging and the total count, loads the page and fills
 * each row's icon in memory. Both methods read through the one DataBaseEntities context held by
 * the instance.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ContratoGraosArquivos.Entidades;
using Jalritor.Util.UI;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ContratoGraosArquivos
{
    public class ConsultarContratosGraosArquivos
    {
        #region Properties

        DataBaseEntities db;

        #endregion

        #region Construtores
        /// <summary>
        /// Uses the caller's context when one is given, so reads share its unit of work; otherwise
        /// it opens its own.
        /// </summary>
        public ConsultarContratosGraosArquivos(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        #endregion
        public List<MV_ContratosGraosArquivos> CarregarDados(int codContratosGraos,
                                    int page, int pageSize, out int totalRecords, SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var getDados = from arq in db.TAB_ContratosGraosArquivos
                           where arq.CodContratosGraos == codContratosGraos
                           select new MV_ContratosGraosArquivos
                           {
                               Cod = arq.Cod,
                               Descricao = arq.Descricao,
                               Arquivo = arq.Arquivo
                           };

            // Only Descricao is sorted; any value other than Ascending, including the default,
            // sorts descending.
            if (direcaoOrdem == SortDirection.Ascending)
                getDados = getDados.OrderBy(x => x.Descricao);
            else
                getDados = getDados.OrderByDescending(x => x.Descricao);


            var paginacao = new Paginacao<MV_ContratosGraosArquivos>().MontaQuery(getDados, page, pageSize);

            // The query runs here for the requested page only; totalRecords comes from Paginacao's
            // count, not from this list.
            var listaRetorno = paginacao.Query.ToList();
            totalRecords = paginacao.QuantidadeRegistros;


            var pathCliente = new PathCliente(db.SessionUser.CodigoCliente);
            string rootFolder = pathCliente.ContratosGraosFolder(codContratosGraos); // Diretório Base dos Arquivos para Download

            rootFolder = System.Web.HttpContext.Current.Request.MapPath(rootFolder);

            foreach (var contratosGraosArquivos in listaRetorno)
            {                
                contratosGraosArquivos.Icone = ArquivosHelper.RetornaIconeArquivo(contratosGraosArquivos.Arquivo, "font-22");
            }

            return listaRetorno;
        }

        /// <summary>
        /// Returns the Arquivo column, which is the stored file name, and null when no row has that
        /// Cod.
        /// </summary>
        public string RetornaDescricaoArquivo(int codContratosGraosArquivos)
        {
            return db.TAB_ContratosGraosArquivos.Where(arq => arq.Cod == codContratosGraosArquivos)
                    .Select(arq => arq.Arquivo)
                    .FirstOrDefault();
        }
    }
}
