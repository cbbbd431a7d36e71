/*
 * Looks up message-sending setups in the ERP database context, either as the raw setup entity by
 * key or as a flat view that merges a setup with its provider's credentials. The constructor uses
 * the caller's context when one is given, so lookups share it, or else creates its own. Both view
 * lookups build a filtered query over the setups and pass it to MontaSelectConfiguracao, which
 * joins the providers, orders the rows and projects them; the first row is taken. Pesquisar throws
 * a business-rule exception when nothing is found, while the view lookups return null.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem
{
    public class PesquisarConfiguracaoEnvioMensagem
    {
        /// <summary>
        /// Context used by every lookup; it is set once in the constructor and never replaced.
        /// </summary>
        private DataBaseEntities _db;
        public PesquisarConfiguracaoEnvioMensagem(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// Returns the setup entity itself rather than the flat view, and turns a missing key into
        /// a RegraDeNegocioException instead of returning null.
        /// </summary>
        public TAB_ConfiguradorEnvioMensagem Pesquisar(int cod)
        {
            TAB_ConfiguradorEnvioMensagem tAB_ConfiguradorEnvioMensagem = _db.TAB_ConfiguradorEnvioMensagem.Find(cod);
            if (tAB_ConfiguradorEnvioMensagem == null)
                throw new RegraDeNegocioException("A Configuração de Envio de Mensagem pesquisada não foi encontrada.");
            return tAB_ConfiguradorEnvioMensagem;
        }

        public MV_ConfiguracaoEnvioMensagemProvedores PesquisarConfiguracao(int cod)
        {
            var query = _db.TAB_ConfiguradorEnvioMensagem.AsQueryable().Where(x => x.Cod == cod);
            // Gives null when the key is unknown or when the setup has no matching provider row,
            // since the join drops such setups.
            return MontaSelectConfiguracao(query).FirstOrDefault();
        }

        /// <summary>
        /// Picks one setup for a content type; with ignorarEmpresa set to true the company filter
        /// is skipped, so setups of every company compete.
        /// </summary>
        public MV_ConfiguracaoEnvioMensagemProvedores PesquisarConfiguracaoEnvioMensagemEmpresa(int codEmpresas, TipoConteudoMensagem tipoConteudoMensagem, bool ignorarEmpresa = false, int? codStatusFinalidade = null)
        {
            var query = _db.TAB_ConfiguradorEnvioMensagem.AsQueryable().Where(x => x.TipoConteudoMensagem == tipoConteudoMensagem);

            if (!ignorarEmpresa)
                query = query.Where(x => x.CodEmpresas == codEmpresas || x.CodEmpresas == null);

            // Only these four content types are filtered by status finality; for any other type
            // codStatusFinalidade has no effect.
            List<TipoConteudoMensagem> ListTipoConteudoMensagem = new List<TipoConteudoMensagem>() { TipoConteudoMensagem.OrdemServico, TipoConteudoMensagem.Pedido, TipoConteudoMensagem.PreVenda, TipoConteudoMensagem.Visitas };
            if (ListTipoConteudoMensagem.Contains(tipoConteudoMensagem))
            {
                // Keeps setups whose status finality matches plus those with none, the latter
                // acting as a general fallback.
                query = query.Where(x => x.CodStatusFinalidade == codStatusFinalidade || x.CodStatusFinalidade == null);
                query = query.OrderByDescending(x => x.CodStatusFinalidade);
            }

            return MontaSelectConfiguracao(query).FirstOrDefault();
        }

        private IQueryable<MV_ConfiguracaoEnvioMensagemProvedores> MontaSelectConfiguracao(IQueryable<TAB_ConfiguradorEnvioMensagem> query)
        {
            // The inner join drops setups with no matching provider. The descending CodEmpresas
            // order, then the descending CodStatusFinalidade order, decides which row
            // FirstOrDefault takes.
            var consultaSql = from confEM in query
                              join confP in _db.TAB_ConfiguradorProvedores
                              on confEM.CodConfiguradorProvedores equals confP.Cod
                              orderby confEM.CodEmpresas descending, confEM.CodStatusFinalidade descending
                              select new MV_ConfiguracaoEnvioMensagemProvedores
                              {
                                  // Nullable setup columns get defaults here: a null template or
                                  // report code becomes 0, a null data source becomes Tags, and
                                  // each null attachment flag becomes false.
                                  Cod = confEM.Cod,
                                  HabilitarEnvioSMSLongo = confP.HabilitarEnvioSMSLongo,
                                  Senha = confP.Senha,
                                  CodTemplatesMensagens = confEM.CodTemplatesMensagens ?? 0,
                                  ConsultaSQLTemplate = confEM.ConsultaSQLTemplate,
                                  FonteDadosTemplate = confEM.FonteDados ?? FonteDadosTemplate.Tags,
                                  TextoMensagem = confEM.TextoMensagem,
                                  TipoAmbiente = confP.TipoAmbiente,
                                  TipoProvedor = confP.TipoProvedor,
                                  Token = confP.Token,
                                  CodStatusFinalidade = confEM.CodStatusFinalidade,
                                  PhoneNumberId = confP.PhoneNumberId,
                                  AccessToken = confP.AccessToken,
                                  WhatsappBusinessId = confP.WhatsappBusinessId,
                                  Usuario = confP.Usuario,
                                  EnviarBoletosNota = confEM.EnviarBoletosNota ?? false,
                                  EnviarDanfeNota = confEM.EnviarDanfeNota ?? false,
                                  EnviarOrdemEntregaNota = confEM.EnviarOrdemEntregaNota ?? false,
                                  EnviarImpressaoPersonalizada = confEM.EnviarImpressaoPersonalizada ?? false,
                                  CodImpressaoGeradorRelatorios = confEM.CodImpressaoGeradorRelatorioArquivos ?? 0
                              };

            // The query is returned unexecuted, so the caller's FirstOrDefault runs the filter,
            // join, order and projection together against the database.
            return consultaSql;
        }
    }
}
