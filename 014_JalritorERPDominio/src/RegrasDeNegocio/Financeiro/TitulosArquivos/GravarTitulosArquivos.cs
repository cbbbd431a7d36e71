using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosArquivos.Entidades;
using System.Data.Entity;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosArquivos
{
    /// <summary>
    /// Classe com as regras para a gravação dos arquivos de Títulos.
    /// </summary>
    public class GravarTitulosArquivos
    {
        /// <summary>
        /// Always a new context, so saves here never share the caller's unit of work.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Inicializa uma instância da classe <see cref="GravarTitulosArquivos" />.
        /// </summary>
        public GravarTitulosArquivos()
        {
            _db = new DataBaseEntities();
        }

        /// <summary>
        /// Grava os registros dos arquivos.
        /// </summary>
        /// <param name="mvTitulosArquivos"></param>
        public void Gravar(MV_TitulosArquivos mvTitulosArquivos)
        {
            string pastaDestino = string.Empty;
            string arq = string.Empty;

            // Only RegraDeNegocioException is caught. The file named in arq, stored in the failing
            // iteration, is deleted and the message is rethrown. Rows saved in earlier iterations remain.
            try
            {
                TAB_FinanceiroTitulos financeiroTitulos = _db.TAB_FinanceiroTitulos.Find(mvTitulosArquivos.CodFinanceiroTitulos);
                if (financeiroTitulos == null) throw new RegraDeNegocioException("Título não encontrado."); //Retornar uma mensagem de erro

                TAB_FinanceiroTitulosArquivos financeiroArquivo = new TAB_FinanceiroTitulosArquivos();
                foreach (var arquivoPostado in mvTitulosArquivos.Arquivos)
                {
                    // Passar os dados do ModelView para o Table.
                    financeiroArquivo = new TAB_FinanceiroTitulosArquivos();
                    financeiroArquivo.CodFinanceiroTitulos = mvTitulosArquivos.CodFinanceiroTitulos;
                    financeiroArquivo.Descricao = arquivoPostado.Descricao;
                    // This placeholder stands until the file is stored, because the stored name
                    // comes from Cod, which exists only after the first SaveChanges.
                    financeiroArquivo.Arquivo = "ArquivoTemp";
                    financeiroArquivo.TAB_FinanceiroTitulos = financeiroTitulos;

                    // Validar o Entity.
                    financeiroArquivo.Validar(TipoDeValidacao.Alterar, _db);

                    // Gravar no banco de dados.
                    _db.TAB_FinanceiroTitulosArquivos.Add(financeiroArquivo);
                    // This first save generates Cod. For example, Cod 57 is passed as "57" for
                    // naming the stored file.
                    _db.SaveChanges();

                    // Mover o arquivo do temp.
                    PathCliente pathCliente = new PathCliente(this._db.SessionUser.CodigoCliente);
                    pastaDestino = pathCliente.TitulosFolder(mvTitulosArquivos.CodFinanceiroTitulos);
                    // Uses the uploaded stream when present. Otherwise it uses raw bytes, which
                    // need Extensao given explicitly.
                    if(arquivoPostado.ArquivoPostado != null)
                    {
                        arq = ArquivosHelper.SalvarArquivo(arquivoPostado.ArquivoPostado, pastaDestino, financeiroArquivo.Cod.ToString());
                    }
                    else
                    {
                        arq = ArquivosHelper.SalvarArquivo(arquivoPostado.ArquivoPostadoBytes, pastaDestino, financeiroArquivo.Cod.ToString(), arquivoPostado.Extensao);
                    }
                    financeiroArquivo.Arquivo = arq;

                    // Atualizar o Caminho do Arquivo.
                    _db.Entry(financeiroArquivo).State = EntityState.Modified;
                    // The second save replaces the placeholder with the stored file name.
                    _db.SaveChanges();
                    arq = string.Empty;
                }
            }
            catch (RegraDeNegocioException ex)
            {
                // Excluir os arquivos físicos.
                ArquivosHelper.DeletarArquivo(pastaDestino, arq);
                // Retornar a exceção.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
