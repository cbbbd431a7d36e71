/*
 * Inserts or updates a message-sending configuration from its view model. A positive Cod selects
 * update: the existing row is loaded and its template mapping rows are deleted. Otherwise a new
 * entity is created. In both cases every field is then copied and the mapping list is rebuilt from
 * deParaEnvioMensagem. Validation runs before the entity is marked modified or added. SaveChanges
 * is called only on request, so a caller sharing the same context can commit it together with
 * other changes. Business-rule exceptions are rethrown wrapped, and any other exception propagates
 * unchanged.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem
{
    public class GravarConfiguracaoEnvioMensagem
    {
        private DataBaseEntities _db;

        public GravarConfiguracaoEnvioMensagem(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// When persisteEntidade is false, the changes stay pending in the context passed to the
        /// constructor, and the caller must call SaveChanges on that same context. The returned
        /// entity is tracked either way.
        /// </summary>
        public TAB_ConfiguradorEnvioMensagem Gravar(MV_ConfiguracaoEnvioMensagem mvConfiguracaoEnvioMensagem, bool persisteEntidade)
        {
            var entidade = new TAB_ConfiguradorEnvioMensagem();
            var tipoValidacao = TipoDeValidacao.Inclusao;

            try
            {
                // Cod 0 or negative means insert, so the new entity created above is kept. For
                // example, Cod 15 loads row 15 and validates it as an update.
                if (mvConfiguracaoEnvioMensagem.Cod > 0)
                {
                    tipoValidacao = TipoDeValidacao.Atualizacao;
                    entidade = _db.TAB_ConfiguradorEnvioMensagem.Find(mvConfiguracaoEnvioMensagem.Cod);
                    if (entidade == null)
                        throw new RegraDeNegocioException("Configuração de Envio de Mensagem não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    // Old mapping rows are removed by querying their foreign key. Because of that,
                    // the list assigned below replaces them instead of adding to them.
                    _db.TAB_ConfiguradorEnvioMensagemDeParaTemplate.RemoveRange(_db.TAB_ConfiguradorEnvioMensagemDeParaTemplate.Where(x => x.CodConfiguradorEnvioMensagem == mvConfiguracaoEnvioMensagem.Cod).ToList());
                }

                entidade.CodConfiguradorProvedores = mvConfiguracaoEnvioMensagem.CodConfiguradorProvedores;
                entidade.CodTemplatesMensagens = mvConfiguracaoEnvioMensagem.CodTemplatesMensagens;
                entidade.CodEmpresas = mvConfiguracaoEnvioMensagem.CodEmpresas;
                entidade.TextoMensagem = mvConfiguracaoEnvioMensagem.TextoMensagem;
                entidade.TipoConteudoMensagem = mvConfiguracaoEnvioMensagem.TipoConteudoMensagem;
                entidade.ConsultaSQLTemplate = mvConfiguracaoEnvioMensagem.ConsultaSQLTemplate;
                entidade.FonteDados = mvConfiguracaoEnvioMensagem.FonteDados;
                entidade.CodStatusFinalidade = mvConfiguracaoEnvioMensagem.CodStatusFinalidade;
                entidade.EnviarDanfeNota = mvConfiguracaoEnvioMensagem.EnviarDanfeNota;
                entidade.EnviarBoletosNota = mvConfiguracaoEnvioMensagem.EnviarBoletosNota;
                entidade.EnviarOrdemEntregaNota = mvConfiguracaoEnvioMensagem.EnviarOrdemEntregaNota;
                entidade.EnviarImpressaoPersonalizada = mvConfiguracaoEnvioMensagem.EnviarImpressaoPersonalizada;
                entidade.CodImpressaoGeradorRelatorioArquivos = mvConfiguracaoEnvioMensagem.CodImpressaoGeradorRelatorio;

                // Each new mapping row is linked to the configuration through this navigation
                // collection, not through an explicit key. A null deParaEnvioMensagem makes Select
                // throw.
                entidade.TAB_ConfiguradorEnvioMensagemDeParaTemplate = mvConfiguracaoEnvioMensagem.deParaEnvioMensagem.Select(x=>new TAB_ConfiguradorEnvioMensagemDeParaTemplate() 
                {
                    CodTemplatesMensagensComponentes = x.CodTemplatesComponentes,
                    ValorTag = x.ValorTag,
                    Finalidade = x.Finalidade,
                    NomeComponente = x.NomeComponenteTemplate
                }).ToList();

                // The validation type tells Validar whether this is an insert or an update. If it
                // throws, the entity is neither added nor marked, and nothing is saved.
                entidade.Validar(tipoValidacao, _db);
                // On update, the entity returned by Find is already tracked. Setting Modified
                // flags all of its scalar properties for update.
                if (mvConfiguracaoEnvioMensagem.Cod > 0)
                    _db.Entry(entidade).State = EntityState.Modified;
                else
                    _db.TAB_ConfiguradorEnvioMensagem.Add(entidade);

                if (persisteEntidade)
                    _db.SaveChanges();


                return entidade;
            }
            catch (RegraDeNegocioException ex)
            {
                // The new exception keeps the same message and carries the original as its inner
                // exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
