/*
 * Saves a message template, creating or editing it in the database and, unless it is an import, at
 * the messaging provider through EnvioMensagem. Gravar loads or maps the entity, checks the body
 * length and the media header file, and registers the template remotely. It then copies the
 * returned identifiers onto the entity before adding it or marking it Modified. Non-import saves
 * set the status to EmAnalise, while imports keep the status and identifiers they bring. The
 * caller may share the context and defer SaveChanges.
 */
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates
{
    using ConfiguracoesEnvioMensagem = Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades.ConfiguracoesEnvioMensagem;
    public class GravarTemplate
    {
        private readonly DataBaseEntities _db;

        public GravarTemplate(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public int Gravar(MV_TemplatesMensagens mvTemplatesMensagens, bool persisteEntidade = true, bool importacao = false)
        {
            TAB_TemplatesMensagens entidade;

            // A Cod of zero or less means a new template mapped from the model. Otherwise the
            // stored row is loaded and its component list is replaced by the model's components.
            if (mvTemplatesMensagens.Cod <= 0)
                entidade = mvTemplatesMensagens.MapearEntidade();
            else
            {
                entidade = _db.TAB_TemplatesMensagens.Find(mvTemplatesMensagens.Cod);
                if (entidade != null)
                    entidade.TAB_TemplateMensagensComponentes = mvTemplatesMensagens.Componentes.Select(x => x.MapearEntidade()).ToList();
            }

            if (entidade == null)
                throw new RegraDeNegocioException("Template não encontrado.");

            // Every save reactivates the template, whatever Ativo held before.
            entidade.Ativo = true;
            RegrasDeNegocio.EnvioMensagem.EnvioMensagem envioMensagem = null;

            // A body of exactly 1000 characters passes, and 1001 is rejected.
            if(mvTemplatesMensagens.Corpo.Length > 1000)
                throw new RegraDeNegocioException("O campo Corpo deve conter menos que 1000 caracteres.");

            if(!importacao)
            {
                envioMensagem = new RegrasDeNegocio.EnvioMensagem.EnvioMensagem(mvTemplatesMensagens.TipoProvedor, new ConfiguracoesEnvioMensagem(mvTemplatesMensagens.CodConfiguradorProvedores));
                // A media header needs an example file. An existing template only needs
                // ArquivoCarregado set, while a new one needs a non-empty Arquivo.
                if(mvTemplatesMensagens.Cabecalho == CabecalhoTemplate.Midia)
                {
                    if(mvTemplatesMensagens.Cod > 0)
                    {    
                        if(!mvTemplatesMensagens.ArquivoCarregado)
                        {
                            throw new RegraDeNegocioException("Necessário carregar um arquivo para o exemplo do cabeçalho.");
                        }
                    }
                    else
                    {
                        if((mvTemplatesMensagens.Arquivo?.Length ?? 0) <= 0)
                        {
                            throw new RegraDeNegocioException("Necessário carregar um arquivo para o exemplo do cabeçalho.");
                        }
                    }
                }
                // The model's Status is overwritten with the stored status before the entity moves
                // to EmAnalise, so the check below sees the status the template had before this
                // save.
                mvTemplatesMensagens.Status = entidade.Status;
                entidade.Status = StatusTemplate.EmAnalise;
            }
            else
                entidade.Status = mvTemplatesMensagens.Status;

            try 
            {
                // An existing template whose status is Erro skips the edit path. It is sent to the
                // provider as a new template and then marked Modified below instead of added. For
                // imports, the supplied status decides the path.
                if (mvTemplatesMensagens.Cod > 0 && mvTemplatesMensagens.Status != StatusTemplate.Erro)
                {
                    entidade.Validar(TipoDeValidacao.Editar, _db);
                    // Existing components for this Cod are excluded through the same context
                    // before the entity is marked Modified.
                    new ExcluirComponentes(_db).Excluir(mvTemplatesMensagens.Cod);
                    if(!importacao)
                    {
                        // An edit sends the stored provider id, upload id and name, so a new Nome
                        // in the model is not applied on this path. Only the returned upload id
                        // and the body are written back.
                        var editaTemplate = envioMensagem.EditarTemplate(new MV_CriarEditarTemplate
                        {
                            Arquivo = mvTemplatesMensagens.Arquivo,
                            IdUploadArquivo = entidade.IdUploadArquivo,
                            Nome = entidade.Nome,
                            NomeArquivoExistente = entidade.IdUploadArquivo,
                            Id = entidade.IDTemplateWhatsapp,
                            Format = EnumHelper.RetornaDescricaoDoEnumerado(mvTemplatesMensagens.Midia, true),
                            MediaType = mvTemplatesMensagens.MediaType,
                            Categoria = EnumHelper.RetornaDescricaoDoEnumerado(mvTemplatesMensagens.Categoria, true),
                            Corpo = mvTemplatesMensagens.Corpo,
                            Componentes = mvTemplatesMensagens.Componentes.Select(x => x.Valor).ToArray()
                        });
                        entidade.IdUploadArquivo = editaTemplate.IdUploadArquivo;
                        entidade.Corpo = mvTemplatesMensagens.Corpo;
                    }
                    _db.Entry(entidade).State = System.Data.Entity.EntityState.Modified;
                }
                else
                {
                    entidade.Validar(TipoDeValidacao.Criar, _db);
                    if(!importacao)
                    {
                        // A new template starts with a blank upload id. The returned template id
                        // and upload id are what later edits send back to the provider.
                        var criaTemplate = envioMensagem.CriarTemplate(new MV_CriarEditarTemplate
                            {
                                Arquivo = mvTemplatesMensagens.Arquivo,
                                IdUploadArquivo = "",
                                Format = EnumHelper.RetornaDescricaoDoEnumerado(mvTemplatesMensagens.Midia, true),
                                MediaType = mvTemplatesMensagens.MediaType,
                                Nome = mvTemplatesMensagens.Nome,
                                Categoria = EnumHelper.RetornaDescricaoDoEnumerado(mvTemplatesMensagens.Categoria, true),
                                Corpo = mvTemplatesMensagens.Corpo,
                                Componentes = mvTemplatesMensagens.Componentes.Select(x => x.Valor).ToArray()
                            });
                        entidade.IdUploadArquivo = criaTemplate.IdUploadArquivo;
                        entidade.IDTemplateWhatsapp = criaTemplate.IDTemplateWhatsapp;
                        entidade.Corpo = mvTemplatesMensagens.Corpo;
                        entidade.Nome = mvTemplatesMensagens.Nome;
                    }
                    else
                    {
                        // Imports take the provider identifiers as given, with no remote call.
                        entidade.IDTemplateWhatsapp = mvTemplatesMensagens.IDTemplateWhatsapp;
                        entidade.IdUploadArquivo = mvTemplatesMensagens.IdUploadArquivo;
                    }

                    if (mvTemplatesMensagens.Cod > 0) _db.Entry(entidade).State = System.Data.Entity.EntityState.Modified;
                    else _db.TAB_TemplatesMensagens.Add(entidade);

                }

                // With persisteEntidade false, the changes stay staged on the context for a later
                // SaveChanges by the caller.
                if(persisteEntidade)
                    _db.SaveChanges();

                return entidade.Cod;
            }
            catch (System.Exception erro)
            {
                // Any failure inside the try, including Validar and provider errors, is rethrown
                // as a RegraDeNegocioException that carries only the message, so the original type
                // and stack trace are lost.
                throw new RegraDeNegocioException(erro.Message);
            }

        }
    }
}
