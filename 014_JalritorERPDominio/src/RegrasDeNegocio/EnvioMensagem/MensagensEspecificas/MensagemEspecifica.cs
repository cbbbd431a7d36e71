/*
 * Sends customer messages by SMS or WhatsApp for business documents such as orders, invoices,
 * visits and service orders. The protected Enviar first picks the sending configuration,
 * explicitly by code or by company, content type and status. It then builds the send parameters,
 * either plain text or a WhatsApp template filled from tag mappings or from a SQL query. Finally
 * the public Enviar looks up the client's phones and sends once per phone through EnvioMensagem.
 * For WhatsApp invoices the attachments are merged into one PDF beforehand, and every lookup
 * shares the _db context.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.DePara;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.MVs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Nota.Entidades;
using Jalritor.ERP.Dominio.Relatorios.OrdemEntrega;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas
{
    using PesquisarConfiguracaoEnvioMensagem = Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.PesquisarConfiguracaoEnvioMensagem;
    using TipoProvedor = Jalritor.Util.TipoProvedor;
    public class MensagemEspecifica
    {
        /// <summary>
        /// Database context used by every query here and handed on to EnvioMensagem,
        /// PesquisarTemplate, ConsultarDePara and OrdemEntrega, so they all work on the same
        /// context.
        /// </summary>
        private readonly DataBaseEntities _db = default;
        public MensagemEspecifica(DataBaseEntities db)
        {
            // When the caller passes null, a new context is created, and that context is then not
            // shared with the caller.
            _db = db != null ? db : new DataBaseEntities();
        }

        /// <summary>
        /// Returns silently when the parameters or the configuration are null. This is how a null
        /// from BuscaConfigEnvioMensagem or MontaDadosEnvioMensagem cancels the send without
        /// raising an error. entidade and dados are used without a null check.
        /// </summary>
        public void Enviar(MV_ConfiguracaoEnvioMensagemProvedores mvEnvioMensagem, ParametrosEnvioMensagem dadosEnvio, EntidadeMensagemEspecifica entidade, MV_MensagemEspecifica dados)
        {
            try
            {
                #region Valida Argumento
                if (dadosEnvio == default || mvEnvioMensagem == default) return;
                #endregion
                #region Envia
                Dictionary<int, string> telefones = RetornaTelefonesCliente(entidade);
                if (mvEnvioMensagem.TipoProvedor == TipoProvedor.Whatsapp)
                {
                    // The client code is the same for every phone, so it is set once before the
                    // loop.
                    dadosEnvio.CodClientes = entidade.CodClientes;
                }
                foreach (var telefone in telefones)
                {
                    if (mvEnvioMensagem.TipoProvedor == TipoProvedor.Whatsapp)
                    {
                        dadosEnvio.OrigemContato = OrigemContato.Cliente;
                        // The same dadosEnvio object is reused for each phone, so these per-phone
                        // fields and the recipient number are overwritten on every iteration.
                        dadosEnvio.CodTelefones = telefone.Key;
                    }
                    dadosEnvio.TelefoneDestinatario = telefone.Value;
                    // A new EnvioMensagem is built for each phone from the same configuration.
                    EnvioMensagem envioMensagem = new EnvioMensagem(mvEnvioMensagem.TipoProvedor, MensagemExpecificasHelper.MontaConfiguracao(mvEnvioMensagem), _db);
                    envioMensagem.EnviarMensagem(dadosEnvio);
                }
                // Copied after the loop, so it carries whatever dadosEnvio holds after the last
                // phone. When the client has no matching phones, no send runs at all.
                dados.MensagemEnviadaComSucesso = dadosEnvio.MensagemEnviadaComSucesso;
                #endregion
            }
            catch (RegraDeNegocioException ex)
            {
                // Rewrapping keeps only the message text, so the original stack trace and inner
                // exception are not carried to the caller.
                throw new RegraDeNegocioException(ex.Message);
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(e.Message);
            }
        }

        /// <summary>
        /// Entry point for derived classes that runs the three steps in order: resolve the
        /// configuration, build the parameters, then send.
        /// </summary>
        protected void Enviar(EntidadeMensagemEspecifica entidade, TipoConteudoMensagem tipoConteudoMensagem, MV_MensagemEspecifica dados, bool ignorarEmpresa = false)
        {
            try
            {
                var mvEnvioMensagem = BuscaConfigEnvioMensagem(dados, tipoConteudoMensagem, ignorarEmpresa);
                ParametrosEnvioMensagem dadosEnvio = MontaDadosEnvioMensagem(entidade, dados, mvEnvioMensagem);
                Enviar(mvEnvioMensagem, dadosEnvio, entidade, dados);
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Runs the same first two steps as Enviar but does not send. The caller gets both objects
        /// and can send later through the public Enviar. Either object may be null, and Enviar then
        /// does nothing.
        /// </summary>
        protected MV_ParametrosEnvioMensagemEspecifica RetornaParametrosEnvioMensagem(EntidadeMensagemEspecifica entidade, TipoConteudoMensagem tipoConteudoMensagem, MV_MensagemEspecifica dados, bool ignorarEmpresa = false)
        {
            var mvEnvioMensagem = BuscaConfigEnvioMensagem(dados, tipoConteudoMensagem, ignorarEmpresa);
            ParametrosEnvioMensagem dadosEnvio = MontaDadosEnvioMensagem(entidade, dados, mvEnvioMensagem);            
            return new MV_ParametrosEnvioMensagemEspecifica() { EnvioMensagem = mvEnvioMensagem, ParametrosEnvioMensagem = dadosEnvio };
        }

        /// <summary>
        /// A positive CodConfiguradorEnvioMensagem takes priority over the lookup by company,
        /// content type and status. Null means no message should be sent.
        /// </summary>
        public MV_ConfiguracaoEnvioMensagemProvedores BuscaConfigEnvioMensagem(MV_MensagemEspecifica dados, TipoConteudoMensagem tipoConteudoMensagem, bool ignorarEmpresa = false)
        {
            MV_ConfiguracaoEnvioMensagemProvedores config = null;
            if (dados.CodConfiguradorEnvioMensagem > 0)
                config = new PesquisarConfiguracaoEnvioMensagem(_db).PesquisarConfiguracao(dados.CodConfiguradorEnvioMensagem);
            else
                config = new PesquisarConfiguracaoEnvioMensagem(_db).PesquisarConfiguracaoEnvioMensagemEmpresa(dados.CodEmpresas, tipoConteudoMensagem, ignorarEmpresa, dados.CodStatus);
            if (config == default) return null;
            // Non-WhatsApp providers are discarded when their environment is NaoUtiliza. For
            // example, an SMS configuration with NaoUtiliza yields null. WhatsApp ignores this
            // setting and instead depends on the plan check below.
            if (config.TipoProvedor != TipoProvedor.Whatsapp && config.TipoAmbiente == TipoAmbienteProvedor.NaoUtiliza) return null;
            if (config.TipoProvedor == TipoProvedor.Whatsapp && !_db.ConfGeral.PlanoAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.WhatsApp_Business_Api)) return null;
            return config;
        }

        /// <summary>
        /// Without ignorarNatureza, the document's nature must allow sending. When the
        /// configuration targets a status (CodStatusFinalidade), a document being edited must have
        /// changed status, and the status must match. Example with target 5: editing without a
        /// status change gives false, a new document with status 5 gives true, and status 3 gives
        /// false. With no target status, only the nature check applies.
        /// </summary>
        public bool VerificaEnvioDadosMensagemValido(bool naturezaEnviaSMS, MV_MensagemEspecifica dados, MV_ConfiguracaoEnvioMensagemProvedores mvEnvioMensagem, bool ignorarNatureza = false)
        {
            if (!ignorarNatureza && !naturezaEnviaSMS) return false;
            if (mvEnvioMensagem.CodStatusFinalidade != null)
            {
                if (!dados.AlterouStatus && dados.EditandoDocumento)
                {
                    return false;
                }
                if (dados.CodStatus != mvEnvioMensagem.CodStatusFinalidade)
                {
                    return false;
                }
            }
            return true;
        }

        public ParametrosEnvioMensagem MontaDadosEnvioMensagem(EntidadeMensagemEspecifica entidade, MV_MensagemEspecifica dados, MV_ConfiguracaoEnvioMensagemProvedores mvEnvioMensagem)
        {
            #region Valida Argumento
            if (entidade == default || mvEnvioMensagem == default) return null;
            var ignoraNaturezaEnviaSMS = false;
            // These are exact type comparisons, so visits and service orders skip the nature flag
            // but subclasses of them would not.
            if (entidade.GetType() == typeof(Visita) || entidade.GetType() == typeof(OrdemServico))
                ignoraNaturezaEnviaSMS = true;
            if (!VerificaEnvioDadosMensagemValido(entidade.NaturezaEnviaSMS ?? false, dados, mvEnvioMensagem, ignoraNaturezaEnviaSMS)) return null;
            #endregion
            #region Monta Mensagem
            // For WhatsApp invoices, dados.Arquivo is replaced by the merged PDF before the
            // template is built, so the media header later attaches the merged file.
            if (entidade.GetType() == typeof(Entidades.Nota) && mvEnvioMensagem.TipoProvedor == TipoProvedor.Whatsapp)
            {
                dados.Arquivo = AjustaArquivosNota(entidade, dados.Arquivo, dados.Danfe, mvEnvioMensagem);
            }
            var dadosEnvio = new ParametrosEnvioMensagem();
            // A positive template code means a WhatsApp template, filled from tags or from SQL
            // depending on FonteDadosTemplate. Otherwise the configured text is sent as is.
            if (mvEnvioMensagem.CodTemplatesMensagens > 0)
            {
                if (mvEnvioMensagem.FonteDadosTemplate == FonteDadosTemplate.Tags)
                    MontaEnvioTemplate(entidade, dados.Arquivo, mvEnvioMensagem, ref dadosEnvio);
                else
                {
                    MontaEnvioTemplateConsultaSQL(entidade, dados.Arquivo, mvEnvioMensagem, ref dadosEnvio);
                }
            }
            else
                dadosEnvio.ConteudoMensagem = mvEnvioMensagem.TextoMensagem;
            return dadosEnvio;
            #endregion
        }

        private void MontaEnvioTemplateConsultaSQL(EntidadeMensagemEspecifica entidade, byte[] arquivo, MV_ConfiguracaoEnvioMensagemProvedores mvEnvioMensagem, ref ParametrosEnvioMensagem dadosEnvio)
        {
            if (mvEnvioMensagem.ConsultaSQLTemplate.Contains("$FiltroCod("))
            {
                // Rewrites the placeholder into an equality filter on the entity's code. For
                // example, "WHERE $FiltroCod(n.Cod)" with Cod 42 becomes "WHERE n.Cod = 42". The
                // greedy pattern runs to the last ")" in the query. The result is written back
                // into the configuration object.
                mvEnvioMensagem.ConsultaSQLTemplate = Regex.Replace(mvEnvioMensagem.ConsultaSQLTemplate, @"\$FiltroCod\((.*)\)", $"$1 = {entidade.Cod}");
            }
            // Only the first row of the result is read. Each variable must appear as a column
            // named with double braces, such as a column "{{1}}" for variable "1". An empty result
            // makes Rows[0] throw.
            DataTable resultados = _db.GerarTabela(mvEnvioMensagem.ConsultaSQLTemplate, "tab");
            MV_TemplateConfigEnvioMensagem template = new PesquisarTemplate(_db).PesquisarDadosConfigEnvioMensagem(mvEnvioMensagem.CodTemplatesMensagens);
            // Variable names are taken from the template's example text, then replaced in place by
            // their values, so the component order follows the example.
            List<string> listaVariaveis = new Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.UI.Componentes(null, null).RetornaVariaveisExemplo(template.Exemplo);
            dadosEnvio.ConteudoMensagem = template.Exemplo;
            dadosEnvio.Whatsapp = new ConfiguracoesWhatsapp();
            for (int i = 0; i < listaVariaveis.Count; i++)
            {
                listaVariaveis[i] = resultados.Rows[0]["{{" + listaVariaveis[i] + "}}"].ToString();
            }
            dadosEnvio.Whatsapp.ComponentesTemplate = listaVariaveis;
            dadosEnvio.Whatsapp.NomeTemplate = template.Nome;
            dadosEnvio.Whatsapp.CodTemplatesMensagens = template.CodTemplatesMensagens;
            dadosEnvio.Whatsapp.CodConfiguradorProvedores = template.CodConfiguradorProvedores;
            // A media header attaches the document with the template's MIME type. Other header
            // types send no file.
            if (template.Cabecalho == CabecalhoTemplate.Midia)
            {
                dadosEnvio.Whatsapp.EnviarDocumento = true;
                dadosEnvio.Whatsapp.NomeArquivo = entidade.NomeArquivo;
                dadosEnvio.Whatsapp.MIMEType = template.MediaType;
                dadosEnvio.Whatsapp.Arquivo = arquivo;
            }
        }

        private void MontaEnvioTemplate(EntidadeMensagemEspecifica entidade, byte[] arquivo, MV_ConfiguracaoEnvioMensagemProvedores mvEnvioMensagem, ref ParametrosEnvioMensagem dadosEnvio)
        {
            MV_TemplateConfigEnvioMensagem template = new PesquisarTemplate(_db).PesquisarDadosConfigEnvioMensagem(mvEnvioMensagem.CodTemplatesMensagens);
            // The mappings are ordered by component name, and that order decides the order of the
            // values sent to the template.
            var depara = new ConsultarDePara(_db).Consultar(mvEnvioMensagem.Cod)
                .OrderBy(x => x.NomeComponenteTemplate)
                .Select(x => new { x.ValorTag, x.NomeComponenteTemplate }).ToList();
            // Only the counts are compared, not the names. For example, 3 template components
            // against 2 mappings raises the error with links to both screens.
            if (!(template.Componentes.Count == depara.Count))
                throw new RegraDeNegocioException($"As variáveis do <a href='CF_TemplatesMensagens.aspx?Cod={mvEnvioMensagem.CodTemplatesMensagens}' target='_blank'>template</a> não correspondem as variáveis informadas na <a href='CF_EnvioMensagem.aspx?Cod={mvEnvioMensagem.Cod}' target='_blank'>configuração de envio</a>.");

            dadosEnvio.ConteudoMensagem = template.Exemplo;
            dadosEnvio.Whatsapp = new ConfiguracoesWhatsapp();
            var tagsSemDados = new List<string>();
            dadosEnvio.Whatsapp.ComponentesTemplate = new List<string>();
            dadosEnvio.Whatsapp.CodTemplatesMensagens = template.CodTemplatesMensagens;
            dadosEnvio.Whatsapp.CodConfiguradorProvedores = template.CodConfiguradorProvedores;

            // Every tag is attempted before failing, so the error lists all unresolved variables
            // at once instead of only the first.
            foreach (var tag in depara)
            {
                try
                {
                    string msg = MensagemExpecificasHelper.MontaMensagem(entidade, tag.ValorTag);
                    // An empty value is treated the same as a failed lookup.
                    if (String.IsNullOrEmpty(msg)) throw new System.Exception();
                    dadosEnvio.Whatsapp.ComponentesTemplate.Add(msg);
                }
                catch (System.Exception)
                {
                    // Tags whose description is blank are left out of the error list.
                    string texto = MensagemExpecificasHelper.RetornaDescricaoDaTag(entidade, tag.ValorTag);
                    if (!String.IsNullOrWhiteSpace(texto))
                        tagsSemDados.Add(texto);
                }
            }
            if (tagsSemDados.Any())
            {
                // The separator puts the dash only before the second and later items. For example,
                // ["Nome","Valor"] gives "...: <br />Nome<br /> -Valor."
                throw new RegraDeNegocioException("Não foi possível buscar o valor para as seguintes variáveis: <br />" + String.Join("<br /> -", tagsSemDados) +".");
            }

            dadosEnvio.Whatsapp.NomeTemplate = template.Nome;

            if (template.Cabecalho == CabecalhoTemplate.Midia)
            {
                dadosEnvio.Whatsapp.EnviarDocumento = true;
                dadosEnvio.Whatsapp.NomeArquivo = entidade.NomeArquivo;
                dadosEnvio.Whatsapp.MIMEType = template.MediaType;
                dadosEnvio.Whatsapp.Arquivo = arquivo;
            }
        }

        private Dictionary<int, string> RetornaTelefonesCliente(EntidadeMensagemEspecifica entidade)
        {
            var query = _db.TAB_Telefones.AsQueryable();
            // Only the client's phones flagged for SMS are selected, whichever provider is used.
            query = query.Where(x => x.CodCadastro == entidade.CodClientes && x.Tabela.Equals("TAB_Clientes") && x.EnviarSMS == true);
            // Starts from an always-false predicate so that each Or adds an allowed purpose.
            // Purpose Geral is always allowed, Comercial is added for Pedido, PreVenda,
            // OrdemServico, Visita and Romaneio, and NotaFiscal is added for Nota. For example, a
            // Nota matches NotaFiscal or Geral.
            var predicate = LinqKit.PredicateBuilder.False<TAB_Telefones>();
            if (entidade.GetType() == typeof(Entidades.Pedido) || entidade.GetType() == typeof(Entidades.PreVenda) ||
                entidade.GetType() == typeof(Entidades.OrdemServico) || entidade.GetType() == typeof(Entidades.Visita) ||
                entidade.GetType() == typeof(Entidades.Romaneio))
            {
                predicate = predicate.Or(x => x.FinalidadeEnvioMensagem == TipoEmail.Comercial);
            }
            else if (entidade.GetType() == typeof(Entidades.Nota))
            {
                predicate = predicate.Or(x => x.FinalidadeEnvioMensagem == TipoEmail.NotaFiscal);
            }
            predicate = predicate.Or(x => x.FinalidadeEnvioMensagem == TipoEmail.Geral);

            // AsExpandable lets the LinqKit-built predicate be translated by the query provider.
            query = query.AsExpandable().Where(predicate);

            // Keyed by the phone record's Cod, which the WhatsApp path stores as CodTelefones. The
            // value is the phone's Descricao, used as the recipient number.
            return query.Select(x => new { x.Cod, x.Descricao }).ToDictionary(x => x.Cod, x => x.Descricao);
        }
        
        /// <summary>
        /// Collects files in a fixed order: custom print, DANFE, boletos, then delivery order. Each
        /// one is included only when its option is on and, for the first two, the file is
        /// non-empty. The files are then merged into one PDF.
        /// </summary>
        private byte[] AjustaArquivosNota(EntidadeMensagemEspecifica entidade, byte[] arquivoPersonalizado, byte[] danfe, MV_ConfiguracaoEnvioMensagemProvedores mvEnvioMensagem)
        {
            List<byte[]> arquivos = new List<byte[]>();
            if (mvEnvioMensagem.EnviarImpressaoPersonalizada && arquivoPersonalizado?.Length > 0) arquivos.Add(arquivoPersonalizado);
            if (mvEnvioMensagem.EnviarDanfeNota && danfe?.Length > 0) arquivos.Add(danfe);
            if (mvEnvioMensagem.EnviarBoletosNota)
            {
                List<string> boletos = _db.TAB_FinanceiroTitulos.AsQueryable().Where(tit => tit.CodNotas == entidade.Cod && !string.IsNullOrEmpty(tit.ArquivoBoletoPDF)).Select(tit => tit.ArquivoBoletoPDF).ToList();
                foreach (var boleto in boletos)
                {
                    // Stored boleto paths are made application-relative before MapPath. This needs
                    // HttpContext.Current, so it depends on running inside a web request. Files
                    // that are not found are skipped without error.
                    var caminho = HttpContext.Current.Server.MapPath(boleto.Replace("..", "~/.."));
                    if (System.IO.File.Exists(caminho))
                        arquivos.Add(System.IO.File.ReadAllBytes(caminho));
                }
            }
            if (mvEnvioMensagem.EnviarOrdemEntregaNota)
            {
                // The delivery order report is generated as bytes for this invoice and company,
                // without opening a local page.
                OrdemEntrega ordemEntrega = new OrdemEntrega(null, _db);
                MV_FiltrosOrdemEntrega filtros = new MV_FiltrosOrdemEntrega();
                filtros.CodEmpresas = entidade.CodEmpresas.ToString();
                filtros.CodNotas = entidade.Cod;
                filtros.AbrirNaPaginaLocal = false;
                arquivos.Add(ordemEntrega.GerarBytes(filtros));
            }
            var pdf = new PDFMerge(arquivos);
            return pdf.Marge().ToArray();
        }
    }
}
