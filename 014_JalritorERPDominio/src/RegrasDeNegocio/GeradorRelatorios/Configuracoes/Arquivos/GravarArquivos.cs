/*
 * Inserts an uploaded report file for a report version, copying the version key plus the
 * description and bytes of the posted file into a new row. The row is validated for insertion and
 * added to the context. It is saved only when persisteEntidade is true, so a caller sharing the
 * context can batch it with other changes.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.Report;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Web.UI;
using System.Web;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos
{
    public class GravarArquivos
    {

        private DataBaseEntities _db;

        public GravarArquivos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Gravar(MV_Arquivos mvArquivo, bool persisteEntidade)
        {
            string pastaCaminhoFisico = string.Empty;
            string nomeArquivo = string.Empty;

            try
            {
                var _tabArquivos = new TAB_GeradorRelatoriosArquivos();
                var _tipoValidacao = TipoDeValidacao.Insercao;
                
                _tabArquivos.CodGeradorRelatoriosVersoes = mvArquivo.CodGeradorRelatoriosVersoes;
                // The description comes from the posted file, not mvArquivo.Descricao; a null
                // Arquivo fails here with an exception the catch does not handle.
                _tabArquivos.Descricao = mvArquivo.Arquivo.Descricao;
                _tabArquivos.ArquivoBytes = mvArquivo.Arquivo.ArquivoPostadoBytes;                

                _tabArquivos.Validar(_tipoValidacao, _db);

                _db.TAB_GeradorRelatoriosArquivos.Add(_tabArquivos);

                if (persisteEntidade)
                    _db.SaveChanges();
            }

            catch (RegraDeNegocioException ex)
            {
                ArquivosHelper.DeletarArquivo(pastaCaminhoFisico, nomeArquivo, null);
                // Rethrows with the same message, keeping the original as the inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
