using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosArquivos
{
    /// <summary>
    /// Classe de exclusão dos arquivos de títulos.
    /// </summary>
    public class ExcluirTitulosArquivos
    {
        /// <summary>
        /// Holds the caller's context when one is passed, so removals made with persisteEntidade
        /// false can be saved by the caller's own SaveChanges.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Inicializa uma instância da classe <see cref="ExcluirTitulosArquivos" />.
        /// </summary>
        /// <param name="db">Context do banco de dados.</param>
        public ExcluirTitulosArquivos(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Função para excluir o arquivo do banco de dados e do servidor.
        /// </summary>
        /// <param name="codFinanceiroTitulosArquivos"></param>
        /// <param name="persisteEntidade">Usar false quando a função não precisa realizar o SaveChanges</param>
        public string Excluir(int codFinanceiroTitulosArquivos, bool persisteEntidade = true)
        {
            //Pegar o titulo que será excluido
            var financeiroTitulosArquivos = _db.TAB_FinanceiroTitulosArquivos.Find(codFinanceiroTitulosArquivos);
            // A missing Cod throws instead of returning. A caller looping over several Cods stops
            // at the first one not found.
            if (financeiroTitulosArquivos == null) throw new RegraDeNegocioException("Arquivo não foi encontrado para realizar a exclusão.");

            // Faz a validação com o Attribute sobre a exclusão do arquivo
            financeiroTitulosArquivos.Validar(TipoDeValidacao.Excluir, _db);

            //Excluir o que foi passado.
            _db.TAB_FinanceiroTitulosArquivos.Remove(financeiroTitulosArquivos);

            // Montar o caminho onde estão os arquivos.
            PathCliente pathCliente = new PathCliente(this._db.SessionUser.CodigoCliente);
            string pastaOrigem = pathCliente.TitulosFolder(financeiroTitulosArquivos.CodFinanceiroTitulos);

            // Caso seja necessário, persiste as alterações do Entity e apaga os arquivos.
           string caminho = string.Empty;
            // With true, the row removal is saved before the file is deleted, so a failing
            // SaveChanges leaves the file on disk. With false, nothing is saved, and the full path
            // is returned for the caller to delete after saving.
            if (persisteEntidade)
            {
                _db.SaveChanges();
                ArquivosHelper.DeletarArquivo(pastaOrigem, financeiroTitulosArquivos.Arquivo);
            }
            else
            {
                caminho = $"{pastaOrigem}{financeiroTitulosArquivos.Arquivo}";
            }

            // Empty when persisteEntidade is true.
            return caminho;
        }

        /// <summary>
        /// Exclui todos os arquivos de um título.
        /// </summary>
        /// <param name="codFinanceiroTitulos"></param>
        public void ExcluirTodosArquivos(int codFinanceiroTitulos, bool persisteEntidade = true)
        {
            // The Cods are loaded into a list first, so each Excluir call can Find and Remove
            // without a query still open.
            List<int> codFinanceiroTitulosArquivos = _db.TAB_FinanceiroTitulosArquivos.Where(arq => arq.CodFinanceiroTitulos == codFinanceiroTitulos).Select(arq => arq.Cod).ToList();

            List<string> caminhos = new List<string>();
            foreach (var codArq in codFinanceiroTitulosArquivos)
            {
                caminhos.Add(this.Excluir(codArq, false));
            }

            // Excluir os arquivos.
            if (persisteEntidade)
            {
                // One SaveChanges covers every removal, and the disk files are deleted after it.
                // With false, the removals stay pending in the context.
                _db.SaveChanges();

                foreach (var caminho in caminhos)
                {
                    ArquivosHelper.DeletarArquivo(caminho);
                }
            }
        }
    }
}
