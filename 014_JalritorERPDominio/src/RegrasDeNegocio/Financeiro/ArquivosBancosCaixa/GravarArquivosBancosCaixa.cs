/*
 * Stores uploaded files as TAB_FinanceiroBancosCaixaArquivos rows, one for each entry in Arquivos,
 * using a context this class always creates itself. Each row is inserted first with a placeholder
 * Arquivo so the database assigns its Cod. The file is then written to a folder and name built
 * from that Cod, and the row is updated with the returned path. Every entry is committed on its
 * own, so rows saved before a failure remain.
 */
using System.Web;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ArquivosBancosCaixa.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ArquivosBancosCaixa
{
    public class GravarArquivosBancosCaixa
    {
        private DataBaseEntities _db;

        public GravarArquivosBancosCaixa()
        {
            _db = new DataBaseEntities();
        }

        /// <summary>
        /// Arquivos must not be null; an empty list writes nothing.
        /// </summary>
        public void Gravar(MV_ArquivosBancosCaixa mvArquivosBancosCaixa)
        {
            string caminhoPastaBancosCaixa = string.Empty;
            string caminhoFisicoArquivo = string.Empty;

            try
            {
                var tabFinanceiroBancosCaixaArquivos = new TAB_FinanceiroBancosCaixaArquivos();

                foreach (var arquivo in mvArquivosBancosCaixa.Arquivos)
                {
                    tabFinanceiroBancosCaixaArquivos = new TAB_FinanceiroBancosCaixaArquivos();
                    tabFinanceiroBancosCaixaArquivos.CodFinanceiroBancosCaixa = mvArquivosBancosCaixa.CodFinanceiroBancosCaixa;
                    tabFinanceiroBancosCaixaArquivos.CodUsuarios = mvArquivosBancosCaixa.CodUsuarios;
                    tabFinanceiroBancosCaixaArquivos.Descricao = arquivo.Descricao;
                    // Placeholder kept until the real path, which depends on the Cod generated by
                    // the next SaveChanges, is known.
                    tabFinanceiroBancosCaixaArquivos.Arquivo = "ArquivoTemp";

                    //Efetua todas as críticas e validações
                    tabFinanceiroBancosCaixaArquivos.Validar(TipoDeValidacao.Add, _db);
                    _db.TAB_FinanceiroBancosCaixaArquivos.Add(tabFinanceiroBancosCaixaArquivos);
                    _db.SaveChanges();

                    var pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);

                    caminhoPastaBancosCaixa = pathCliente.BancosCaixaFolder(tabFinanceiroBancosCaixaArquivos.Cod);
                    caminhoFisicoArquivo = ArquivosHelper.SalvarArquivo(arquivo.ArquivoPostado, caminhoPastaBancosCaixa, tabFinanceiroBancosCaixaArquivos.Cod.ToString());

                    tabFinanceiroBancosCaixaArquivos.Arquivo = caminhoFisicoArquivo;
                    _db.Entry(tabFinanceiroBancosCaixaArquivos).State = System.Data.Entity.EntityState.Modified;
                    _db.SaveChanges();

                    // Cleared so that the catch does not delete an earlier file that was saved, if
                    // the next entry fails before its own file is written.
                    caminhoPastaBancosCaixa = string.Empty;
                    caminhoFisicoArquivo = string.Empty;
                }
            }
            catch (RegraDeNegocioException excessao)
            {
                //Deleta o arquivo se por acaso ele já foi gravado no servidor com sucesso, mas a gravação no banco de dados falhou!                
                ArquivosHelper.DeletarArquivo(caminhoPastaBancosCaixa, caminhoFisicoArquivo, null);

                // Only RegraDeNegocioException triggers the cleanup, and it is rethrown wrapped
                // with the same message.
                throw new RegraDeNegocioException(excessao.Message, excessao);
            }
        }
    }
}
