using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util.UI.Mensagens;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ChequesArquivos
{
    /// <summary>
    /// Classe de exclusão dos arquivos de cheques.
    /// </summary>
    public class ExcluirChequesArquivos
    {
        /// <summary>
        /// Holds the caller's context when one is passed, so removals left unsaved can be committed
        /// by the caller.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Inicializa uma instância da classe <see cref="ExcluirChequesArquivos" />.
        /// </summary>
        /// <param name="db">Context do banco de dados.</param>
        public ExcluirChequesArquivos(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Função para excluir o arquivo do banco de dados e do servidor.
        /// </summary>
        /// <param name="codChequesArquivos"></param>
        /// <param name="persisteEntidade">Usar false quando a função não precisa realizar o SaveChanges</param>
        public string Excluir(int codChequesArquivos, bool persisteEntidade = true)
        {
            //Pegar o Cheque que será excluido
            var chequesArquivos = _db.TAB_ChequesArquivos.Find(codChequesArquivos);
            // A missing Cod throws, which stops any loop calling this method.
            if (chequesArquivos == null) throw new RegraDeNegocioException("Arquivo não foi encontrado para realizar a exclusão.");

            // Faz a validação com o Attribute sobre a exclusão do arquivo
            chequesArquivos.Validar(TipoDeValidacao.Excluir, _db);

            //Excluir o arquivo do banco de dados.
            _db.TAB_ChequesArquivos.Remove(chequesArquivos);

            // Montar o caminho onde estão os arquivos.
            PathCliente pathCliente = new PathCliente(this._db.SessionUser.CodigoCliente);
            string pastaOrigem = pathCliente.ChequesFolder();

            // Caso seja necessário, persiste as alterações do Entity e apaga os arquivos.
            string caminho = string.Empty;
            // The row removal is saved before the file is deleted, so a failing SaveChanges keeps
            // the file. With false, the full path is returned for the caller to delete.
            if (persisteEntidade)
            {
                _db.SaveChanges();
                ArquivosHelper.DeletarArquivo(pastaOrigem, chequesArquivos.Arquivo);
            }
            else
            {
                caminho = $"{pastaOrigem}{chequesArquivos.Arquivo}";
            }

            // Empty when persisteEntidade is true.
            return caminho;
        }

        /// <summary>
        /// Excluir os arquivos de cheques antigos que já foram inseridos e de cheques com Código nulo.
        /// </summary>
        /// <param name="persisteEntidade"></param>
        public void ExcluirArquivosPendentes(bool persisteEntidade = true)
        {
            // Pending means uploaded by the current user and not yet linked to a cheque. Other
            // users' rows are not touched.
            List<int> codChequesArquivos = _db.TAB_ChequesArquivos.Where(arq => arq.CodUsuarios == _db.SessionUser.Cod && arq.CodCheques == null).Select(arq => arq.Cod).ToList();

            List<string> caminhos = new List<string>();
            foreach (var codArq in codChequesArquivos)
            {
                caminhos.Add(this.Excluir(codArq, false));
            }

            // Excluir os arquivos.
            if (persisteEntidade)
            {
                // One SaveChanges covers every removal, then the disk files are deleted. With
                // false, the removals stay pending in the context.
                _db.SaveChanges();

                foreach (var caminho in caminhos)
                {
                    ArquivosHelper.DeletarArquivo(caminho);
                }
            }
        }

        /// <summary>
        /// Excluir todos os aqruivos vinculados a um cheque específico que já foram salvos.
        /// </summary>
        /// <param name="CodCheques"></param>
        /// <param name="persisteEntidade"></param>
        public void ExcluirArquivosCheque(int CodCheques, bool persisteEntidade = true)
        {
            // Selects every file of the cheque, whoever uploaded it.
            List<int> codChequesArquivos = _db.TAB_ChequesArquivos.Where(arq => arq.CodCheques == CodCheques).Select(arq => arq.Cod).ToList();

            List<string> caminhos = new List<string>();
            foreach (var codArq in codChequesArquivos)
            {
                caminhos.Add(this.Excluir(codArq, false));
            }

            // Excluir os arquivos.
            if (persisteEntidade)
            {
                _db.SaveChanges();

                foreach (var caminho in caminhos)
                {
                    ArquivosHelper.DeletarArquivo(caminho);
                }
            }
        }

        /// <summary>
        /// Works on disk only and removes no row. Each item is appended to the cheques folder path
        /// as a bare file name. A null list throws.
        /// </summary>
        public void ExcluirArquivosChequesDescricao(List<string> arquivos)
        {
            Util.UI.PathCliente pathCliente = new Util.UI.PathCliente(_db.SessionUser.CodigoCliente);
            string pastaOrigem = pathCliente.ChequesFolder();
            foreach (var item in arquivos)
            {
                ArquivosHelper.DeletarArquivo(pastaOrigem + item);
            }
        }
    }
}
