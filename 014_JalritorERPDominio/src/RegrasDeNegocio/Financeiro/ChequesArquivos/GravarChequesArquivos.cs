using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ChequesArquivos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ChequesArquivos
{
    /// <summary>
    /// Classe com as regras para a gravação dos arquivos de Cheques.
    /// </summary>
    public class GravarChequesArquivos
    {
        /// <summary>
        /// Always a new context, separate from the caller's.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Inicializa uma instância da classe <see cref="GravarChequesArquivos" />.
        /// </summary>
        public GravarChequesArquivos()
        {
            _db = new DataBaseEntities();
        }

        /// <summary>
        /// Grava os registros dos arquivos.
        /// </summary>
        /// <param name="mvChequesArquivos"></param>
        public void Gravar(MV_ChequesArquivos mvChequesArquivos)
        {
            string pastaDestino = string.Empty;
            string arq = string.Empty;

            try
            {
                TAB_ChequesArquivos financeiroArquivo = new TAB_ChequesArquivos();
                foreach (var arquivoPostado in mvChequesArquivos.Arquivos)
                {
                    // Passar os dados do ModelView para o Table.
                    financeiroArquivo = new TAB_ChequesArquivos();
                    pastaDestino = string.Empty;
                    arq = string.Empty;
                    // New uploads start unlinked, marked only by CodUsuarios. That is how
                    // CarregarDados with Cod 0 and ExcluirArquivosPendentes find them.
                    financeiroArquivo.CodCheques = null;
                    financeiroArquivo.Descricao = arquivoPostado.Descricao;
                    financeiroArquivo.Arquivo = "ArquivoTemp";
                    financeiroArquivo.CodUsuarios = mvChequesArquivos.CodUsuarios;

                    // Validar o Entity.
                    financeiroArquivo.Validar(TipoDeValidacao.Alterar, _db);

                    // Gravar no banco de dados.
                    _db.TAB_ChequesArquivos.Add(financeiroArquivo);
                    // This save generates Cod, which names the stored file.
                    _db.SaveChanges();

                    // Mover o arquivo do temp.
                    PathCliente pathCliente = new PathCliente(this._db.SessionUser.CodigoCliente);
                    pastaDestino = pathCliente.ChequesFolder();
                    // Only the stream is used here, with no byte-array alternative, so
                    // ArquivoPostado must be set.
                    arq = ArquivosHelper.SalvarArquivo(arquivoPostado.ArquivoPostado, pastaDestino, financeiroArquivo.Cod.ToString());
                    financeiroArquivo.Arquivo = arq;

                    // Atualizar o Caminho do Arquivo.
                    _db.Entry(financeiroArquivo).State = EntityState.Modified;
                    _db.SaveChanges();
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

        public void GravaCheque(MV_ChequesArquivos mvChequesArquivos)
        {
            string pastaDestino = string.Empty;
            string arq = string.Empty;

            try
            {
                // Takes every row of the current session user, not the Cods in mvChequesArquivos,
                // so all of that user's pending uploads go to this cheque.
                var list = _db.TAB_ChequesArquivos.Where(x => x.CodUsuarios == _db.SessionUser.Cod).ToList();

                foreach (var arquivoPostado in list)
                {
                    // Passar os dados do ModelView para o Table.
                    arquivoPostado.CodCheques = mvChequesArquivos.CodCheques;
                    // Clearing CodUsuarios removes the row from the pending set, so it no longer
                    // shows under Cod 0 and is not deleted as pending.
                    arquivoPostado.CodUsuarios = null;

                    // Validar o Entity.
                    arquivoPostado.Validar(TipoDeValidacao.Alterar, _db);

                    // Gravar no banco de dados.
                    _db.TAB_ChequesArquivos.Add(arquivoPostado);
                    // Add marks the already tracked row as Added. Resetting it to Modified makes
                    // SaveChanges update the row instead of inserting a copy.
                    _db.Entry(arquivoPostado).State = EntityState.Modified;
                    // One save per row, so rows linked before a failing validation stay linked.
                    _db.SaveChanges();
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
