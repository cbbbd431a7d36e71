using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosArquivos.Entidades;
using Jalritor.Util.UI;
using System.Collections.Generic;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosArquivos
{
    /// <summary>
    /// Classe com as regras de carregamento dos dados no banco para Titulos Arquivos.
    /// </summary>
    public class ConsultarTitulosArquivos
    {
        /// <summary>
        /// Keeps the caller's context when one is passed, so queries share its tracked state and
        /// SessionUser. Otherwise this class creates and keeps its own context.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Inicializa uma instância da classe <see cref="ConsultarTitulosArquivos" />.
        /// </summary>
        /// <param name="db">Context do banco de dados.</param>
        public ConsultarTitulosArquivos(DataBaseEntities db = null)
        {
            // Verificações necessárias.
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Pegar os arquivos da tabela TAB_FinanceiroTitulosArquivos.
        /// </summary>
        /// <param name="codFinanceiroTitulos">Código do Título.</param>
        /// <param name="page"></param>
        /// <param name="pageSize"></param>
        /// <param name="totalRecords"></param>
        /// <returns></returns>
        public List<MV_TitulosArquivosConsulta> CarregarDados(int codFinanceiroTitulos, int page, int pageSize, out int totalRecords, System.Web.UI.WebControls.SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending)
        {
            // Query base.
            var query = _db.TAB_FinanceiroTitulosArquivos.Where(arq => arq.CodFinanceiroTitulos == codFinanceiroTitulos).Select(arq => new MV_TitulosArquivosConsulta()
            {
                Cod = arq.Cod,
                Descricao = arq.Descricao,
                Arquivo = arq.Arquivo
            });

            // Ordenação da query base.
            if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                query = query.OrderBy(x => x.Descricao);
            else
                query = query.OrderByDescending(x => x.Descricao);

            // Paginação.
            var paginacao = new Repositorio.Paginacao<MV_TitulosArquivosConsulta>().MontaQuery(query, page, pageSize);
            // The query runs only here, after ordering and paging, so a single page is read.
            // totalRecords is whatever Paginacao reports, and the grid pager uses it.
            var resultado = paginacao.Query.ToList();
            totalRecords = paginacao.QuantidadeRegistros;

            // Pegar o ícone dos arquivos.
            PathCliente pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);
            string pastaOrigem = pathCliente.TitulosFolder(codFinanceiroTitulos);
            pastaOrigem = HttpContext.Current.Request.MapPath(pastaOrigem);

            // Icons are set in memory after ToList, because RetornaIconeArquivo cannot be
            // translated inside a LINQ to Entities query.
            foreach (MV_TitulosArquivosConsulta item in resultado)
            {
                item.Icone = ArquivosHelper.RetornaIconeArquivo(item.Arquivo, "font-22");
            }

            return resultado;
        }

        /// <summary>
        /// Retornar a descrição de um arquivo.
        /// </summary>
        /// <param name="codFinanceiroTitulosArquivos">Código do Título/Arquivo.</param>
        /// <returns></returns>
        public string RetornaDescricaoArquivo(int codFinanceiroTitulosArquivos)
        {
            // Returns the stored Arquivo value, not Descricao. FirstOrDefault gives null when no
            // row has this Cod.
            var descricao = _db.TAB_FinanceiroTitulosArquivos.Where(arq => arq.Cod == codFinanceiroTitulosArquivos)
                                                             .Select(arq => arq.Arquivo)
                                                             .FirstOrDefault();

            return descricao;
        }
    }
}
