/*
 * Stores uploaded project files. Each file gets a row saved with a placeholder name to obtain its
 * key, is then written under the client's project folder named after that key, and the row is
 * saved again with the stored name. A new private context is used and saving happens per file, so
 * earlier files stay saved if a later one fails.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class GravarProjetosArquivos
    {
        private DataBaseEntities _db;

        public GravarProjetosArquivos()
        {            
            _db = new DataBaseEntities();
        }

        public void Gravar(ProjetosArquivos projetosArquivos)
        {

            string CaminhoBase = string.Empty;

            string NomeArquivo = string.Empty;

            try
            {
                Repositorio.ModelCRM.crm_TAB_ProjetosArquivos arquivobd = new Repositorio.ModelCRM.crm_TAB_ProjetosArquivos();

                Repositorio.ModelCRM.crm_TAB_Projetos projeto = null;

                if (projetosArquivos.crm_TAB_Projetos == null)
                    projeto = new PesquisarProjetos(_db).Pesquisar(projetosArquivos.CodProjetos);
                else
                    projeto = projetosArquivos.crm_TAB_Projetos;

                foreach (var arquivo in projetosArquivos.Arquivos)
                {
                    arquivobd = new Repositorio.ModelCRM.crm_TAB_ProjetosArquivos();
                    arquivobd.CodProjetos = projetosArquivos.CodProjetos;

                    arquivobd.Descricao = arquivo.Descricao;              
                    // Placeholder until the real stored name is known; Arquivo is overwritten
                    // after the file is written.
                    arquivobd.Arquivo = "ArquivoTemp";

                    arquivobd.crm_TAB_Projetos = projeto;

                    arquivobd.Validar(TipoDeValidacao.Incluir, _db, true);

                    _db.crm_TAB_ProjetosArquivos.Add(arquivobd);
                    // This first save assigns arquivobd.Cod, which becomes the base name of the
                    // stored file.
                    _db.SaveChanges();

                    PathCliente pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);

                    CaminhoBase = pathCliente.CRMProjetosArquivos(projetosArquivos.CodProjetos);

                    NomeArquivo = ArquivosHelper.SalvarArquivo(arquivo.ArquivoPostado, CaminhoBase, arquivobd.Cod.ToString());

                    arquivobd.Arquivo = NomeArquivo;
                    _db.Entry(arquivobd).State = System.Data.Entity.EntityState.Modified;
                    _db.SaveChanges();

                    // Clearing the path and name keeps the catch block from deleting an earlier,
                    // already recorded file.
                    CaminhoBase = string.Empty;
                    NomeArquivo = string.Empty;

                }
            }
            catch(RegraDeNegocioException ex)
            {
                // Deletes the file written in the failing iteration; both values are empty if the
                // error came before writing.
                ArquivosHelper.DeletarArquivo(CaminhoBase, NomeArquivo);
                throw new RegraDeNegocioException(ex.Message, ex);
            }

        }


    }
}
