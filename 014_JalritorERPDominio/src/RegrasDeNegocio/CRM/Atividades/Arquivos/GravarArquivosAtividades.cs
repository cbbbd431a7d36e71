/*
 * Stores uploaded files for CRM activities, both as database rows and as files in the client's
 * folder. Each file is saved in two steps: a row is inserted first so the database gives it a Cod,
 * then the file is written to disk and the row is updated with the name that
 * ArquivosHelper.SalvarArquivo returns. One Gravar takes a batch of posted files for an activity
 * or, without one, for a user; the other takes a single integration file. On a business-rule
 * exception, the current file is deleted from disk and the exception is rethrown, wrapped.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Arquivos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Arquivos
{
    public class GravarArquivosAtividades
    {
        private DataBaseEntities _db { get; set; }

        public GravarArquivosAtividades(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void Gravar(ArquivosAtividades arquivos)
        {
            var caminho = string.Empty;
            var nomeArquivo = string.Empty;

            try
            {
                ERP.Dominio.Repositorio.ModelCRM.crm_TAB_Atividades atividade = null;
                TipoDeValidacao tipoDeValidacao;
                // A positive CodAtividade means the activity must exist and the rows are validated
                // as additions. Otherwise, for a user's temporary files, validation runs as
                // Nenhum.
                if (arquivos.CodAtividade > 0)
                {
                    tipoDeValidacao = TipoDeValidacao.Adicionar;
                    atividade = _db.crm_TAB_Atividades.Find(arquivos.CodAtividade);
                    if (atividade == null)
                        throw new RegraDeNegocioException("Atividade não encontrada.");
                }
                else
                {
                    tipoDeValidacao = TipoDeValidacao.Nenhum;
                }

                foreach (ArquivosHelper.Arquivo arquivo in arquivos.Arquivos)
                {
                    // Resetting these for each file makes the catch clean up only the current
                    // file. Rows and files saved in earlier passes stay.
                    caminho = string.Empty;
                    nomeArquivo = string.Empty;
                    var atividadesArquivo = new ERP.Dominio.Repositorio.ModelCRM.crm_TAB_AtividadesArquivos();
                    atividadesArquivo.CodAtividades = arquivos.CodAtividade;
                    atividadesArquivo.CodUsuarios = arquivos.CodUsuarios;
                    atividadesArquivo.crm_TAB_Atividades = atividade;
                    // A fixed name fills NomeArquivo for the first save. The real name is known
                    // only after the file is written, and writing it needs the Cod generated by
                    // this insert.
                    atividadesArquivo.NomeArquivo = "ArquivoTemp";
                    atividadesArquivo.Descricao = arquivo.ArquivoPostado.FileName;

                    atividadesArquivo.Validar(tipoDeValidacao, _db);

                    // When an activity was loaded, the entry is first set to Modified. The
                    // following Add sets it to Added, so the row is still inserted.
                    if (atividadesArquivo.crm_TAB_Atividades != null)
                        _db.Entry(atividadesArquivo).State = System.Data.Entity.EntityState.Modified;
                    _db.crm_TAB_AtividadesArquivos.Add(atividadesArquivo);
                    _db.SaveChanges();

                    var pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);
                    if (atividadesArquivo.CodAtividades > 0)
                        caminho = pathCliente.CRMAtividadesArquivos(atividadesArquivo.CodAtividades.GetValueOrDefault());
                    else
                        caminho = pathCliente.CRMAtividadesArquivosTemp(atividadesArquivo.CodUsuarios.GetValueOrDefault());

                    // The row's Cod is passed to the helper along with the folder chosen just
                    // above.
                    nomeArquivo = ArquivosHelper.SalvarArquivo(arquivo.ArquivoPostado, caminho, atividadesArquivo.Cod.ToString());
                    atividadesArquivo.NomeArquivo = nomeArquivo;

                    // The second save writes the real file name over the fixed one.
                    _db.Entry(atividadesArquivo).State = System.Data.Entity.EntityState.Modified;
                    _db.SaveChanges();
                }
            }
            catch (RegraDeNegocioException e)
            {
                // deleta o arquivo do path caso de erro ao salvar.
                ArquivosHelper.DeletarArquivo(caminho, nomeArquivo);

                // Only RegraDeNegocioException is handled here; other exceptions pass through
                // without the disk cleanup.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }

        public void Gravar(ArquivosIntegracaoCRM arquivo)
        {
            var caminho = string.Empty;
            var nomeArquivo = string.Empty;
            // The integration path always validates as Nenhum, with or without an activity.
            var tipoDeValidacao = TipoDeValidacao.Nenhum;

            try
            {
                ERP.Dominio.Repositorio.ModelCRM.crm_TAB_Atividades atividade = null;
                if (arquivo.CodAtividades > 0)
                {
                    atividade = _db.crm_TAB_Atividades.Find(arquivo.CodAtividades);
                    if (atividade == null)
                        throw new RegraDeNegocioException("Atividade não encontrada.");
                }

                var atividadesArquivo = new ERP.Dominio.Repositorio.ModelCRM.crm_TAB_AtividadesArquivos();
                atividadesArquivo.CodAtividades = arquivo.CodAtividades;
                atividadesArquivo.crm_TAB_Atividades = atividade;
                atividadesArquivo.NomeArquivo = "ArquivoTemp";
                atividadesArquivo.Descricao = arquivo.NomeArquivo;

                atividadesArquivo.Validar(tipoDeValidacao, _db);

                if (atividadesArquivo.crm_TAB_Atividades != null)
                    _db.Entry(atividadesArquivo).State = System.Data.Entity.EntityState.Modified;
                _db.crm_TAB_AtividadesArquivos.Add(atividadesArquivo);
                _db.SaveChanges();

                var pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);
                // The folder is always the activity folder for the row's CodAtividades, with a
                // null code read as 0.
                caminho = pathCliente.CRMAtividadesArquivos(atividadesArquivo.CodAtividades.GetValueOrDefault());

                // A blank Bytes64 means the raw Bytes are saved under arquivo.NomeArquivo.
                // Otherwise, the Base64 text is saved with the row's Cod passed as well.
                if (string.IsNullOrWhiteSpace(arquivo.Bytes64))
                    nomeArquivo = ArquivosHelper.SalvarArquivo(arquivo.Bytes, caminho, arquivo.NomeArquivo, "", false, "");
                else
                    nomeArquivo = ArquivosHelper.SalvarArquivo(arquivo.Bytes64, caminho, arquivo.NomeArquivo, atividadesArquivo.Cod.ToString());

                atividadesArquivo.NomeArquivo = nomeArquivo;

                _db.Entry(atividadesArquivo).State = System.Data.Entity.EntityState.Modified;
                _db.SaveChanges();
            }
            catch (RegraDeNegocioException e)
            {
                // deleta o arquivo do path caso de erro ao salvar.
                ArquivosHelper.DeletarArquivo(caminho, nomeArquivo);

                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
