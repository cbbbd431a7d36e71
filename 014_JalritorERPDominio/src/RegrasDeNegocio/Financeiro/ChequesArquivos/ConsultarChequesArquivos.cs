/*
 * Reads attachment rows for cheques and returns one sorted page of them as view models.
 * CarregarDados picks rows either by cheque code or, when the code is 0, by the session user. It
 * projects the rows, orders them by Descricao, pages them through Paginacao, then fills each
 * item's icon in memory. RetornaDescricaoArquivo looks up the stored file name of a single row.
 * Both methods use the context held by the instance.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ChequesArquivos.Entidades;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using HtmlAnchor = System.Web.UI.HtmlControls.HtmlAnchor;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ChequesArquivos
{
    /// <summary>
    /// Classe com as regras de carremento dos dados no banco para Cheques Arquivos.
    /// </summary>
    public class ConsultarChequesArquivos
    {
        /// <summary>
        /// Context given to the constructor or created there; its SessionUser supplies the user and
        /// client codes the queries depend on.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Inicializa uma instância da classe <see cref="ConsultarChequesArquivos" />.
        /// </summary>
        /// <param name="db">Context do banco de dados.</param>
        public ConsultarChequesArquivos(DataBaseEntities db = null)
        {
            // Verificações necessárias.
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Pegar os arquivos da tabela TAB_ChequesArquivos.
        /// </summary>
        /// <param name="codCheques"></param>
        /// <param name="page"></param>
        /// <param name="pageSize"></param>
        /// <param name="totalRecords"></param>
        /// <returns></returns>
        public List<MV_ChequesArquivosConsulta> CarregarDados(int codCheques, int page, int pageSize, out int totalRecords, System.Web.UI.WebControls.SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending)
        {
            // Query baase.
            IQueryable<MV_ChequesArquivosConsulta> query;
            // A code of 0 selects attachments by user instead of by cheque; these are the rows
            // Gravar stores with CodCheques null and the user's code.
            if (codCheques == 0)
            {
                // GravaCheque clears CodUsuarios when it links the user's rows to a cheque, so
                // this filter returns only rows not yet linked.
                query = _db.TAB_ChequesArquivos.Where(arq => arq.CodUsuarios == _db.SessionUser.Cod).Select(arq => new MV_ChequesArquivosConsulta()
                {
                    Cod = arq.Cod,
                    Descricao = arq.Descricao,
                    Arquivo = arq.Arquivo
                });
            }
            else
            {
                // With a real cheque code the user is ignored; for example, codCheques 15 returns
                // every row whose CodCheques is 15.
                query = _db.TAB_ChequesArquivos.Where(arq => arq.CodCheques == codCheques).Select(arq => new MV_ChequesArquivosConsulta()
                {
                    Cod = arq.Cod,
                    Descricao = arq.Descricao,
                    Arquivo = arq.Arquivo
                });
            }

            // Ordenação da query base.
            if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                query = query.OrderBy(x => x.Descricao);
            else
                query = query.OrderByDescending(x => x.Descricao);

            // Paginação.
            var paginacao = new Paginacao<MV_ChequesArquivosConsulta>().MontaQuery(query, page, pageSize);
            // The query first runs here, limited to one page and already ordered by Descricao, so
            // each page is a slice of that order.
            var resultado = paginacao.Query.ToList();
            totalRecords = paginacao.QuantidadeRegistros;

            // Pegar o ícone dos arquivos.
            Util.UI.PathCliente pathCliente = new Util.UI.PathCliente(_db.SessionUser.CodigoCliente);
            string pastaOrigem = pathCliente.ChequesFolder();
            pastaOrigem = HttpContext.Current.Request.MapPath(pastaOrigem);

            foreach (MV_ChequesArquivosConsulta item in resultado)
            {
                // Runs on the loaded page in memory, with one helper call per returned row,
                // because the projection leaves Icone unset.
                item.Icone = Util.UI.ArquivosHelper.RetornaIconeArquivo(item.Arquivo, "font-22");
            }

            return resultado;
        }

        /// <summary>
        /// Retornar a descrição de um arquivo
        /// </summary>
        /// <param name="codChequesArquivos"></param>
        /// <returns></returns>
        public string RetornaDescricaoArquivo(int codChequesArquivos)
        {
            string descricao = "";
                // Returns the Arquivo value, which is the stored file name, of the row with that
                // Cod; FirstOrDefault gives null when no row matches.
                descricao = _db.TAB_ChequesArquivos.Where(arq => arq.Cod == codChequesArquivos)
                                                                 .Select(arq => arq.Arquivo)
                                                                 .FirstOrDefault();


            return descricao;
        }
    }
}
