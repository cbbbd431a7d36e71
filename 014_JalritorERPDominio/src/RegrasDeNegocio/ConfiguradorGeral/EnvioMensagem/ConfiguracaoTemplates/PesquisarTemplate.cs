/*
 * Reads a single template in three shapes: a full editable model with components, a lighter model
 * found by the provider's template id, and the data the send configuration needs. Pesquisar throws
 * when the code is unknown, while the other two return null.
 */
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates
{
    public class PesquisarTemplate
    {
        private readonly DataBaseEntities _db;

        public PesquisarTemplate(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }
        
        public MV_TemplatesMensagens Pesquisar(int codTemplates)
        {
            // Find uses the context's key lookup and returns a tracked entity, unlike the two
            // no-tracking reads below.
            var entidade = _db.TAB_TemplatesMensagens.Find(codTemplates);
            if (entidade == null)
                throw new RegraDeNegocioException("Template não encontrado.");

            // The model is filled from the stored row, and its components are read through
            // ConsultarComponentes on the same context. MediaType and IDTemplateWhatsapp are not
            // copied.
            return new MV_TemplatesMensagens
            {
                Cod = entidade.Cod,
                Descricao = entidade.Descricao,
                Nome = entidade.Nome,
                Ativo = entidade.Ativo,
                Categoria = entidade.Categoria,
                Corpo = entidade.Corpo,
                Status = entidade.Status,
                IdUploadArquivo = entidade.IdUploadArquivo,
                Midia = entidade.Midia,
                Cabecalho = entidade.Cabecalho,
                CodConfiguradorProvedores = entidade.CodConfiguradorProvedores,
                Componentes = new ConsultarComponentes(_db).Consultar(entidade.Cod).ToList()
            };
        }
        public MV_TemplatesMensagens PesquisarIdWhatsapp(string idWhatsapp)
        {
            // If more than one row shares the provider id, FirstOrDefault takes one of them with
            // no ordering applied.
            var entidade =  _db.TAB_TemplatesMensagens.AsNoTracking().Where(x => x.IDTemplateWhatsapp == idWhatsapp).FirstOrDefault();
            if (entidade == null)
                return null;

            // Only identity, naming, category, body and status are filled. Components, media and
            // provider fields stay at their defaults.
            return new MV_TemplatesMensagens
            {
                Cod = entidade.Cod,
                Descricao = entidade.Descricao,
                Nome = entidade.Nome,
                Ativo = entidade.Ativo,
                Categoria = entidade.Categoria,
                Corpo = entidade.Corpo,
                Status = entidade.Status
            };
        }

        public MV_TemplateConfigEnvioMensagem PesquisarDadosConfigEnvioMensagem(int codTemplatesMensagens)
        {
            // Runs as one query that projects the template and its components together. Corpo
            // becomes Exemplo, each component's Nome becomes Descricao, and an unknown code yields
            // null.
            return _db.TAB_TemplatesMensagens
                .AsNoTracking()
                .Where(w => w.Cod == codTemplatesMensagens)
                .Select(t => new MV_TemplateConfigEnvioMensagem 
                {
                    CodTemplatesMensagens = t.Cod,
                    CodConfiguradorProvedores = t.CodConfiguradorProvedores,
                    Exemplo = t.Corpo,
                    Nome = t.Nome,
                    Cabecalho = t.Cabecalho,
                    Midia = t.Midia,
                    MediaType = t.MediaType,
                    Componentes = t.TAB_TemplateMensagensComponentes
                        .Select(c => new MV_ComponenteConfigEnvioMensagem
                        {
                            Cod = c.Cod,
                            Descricao = c.Nome
                        }).ToList()
                    }
                ).FirstOrDefault();
        }
    }
}
