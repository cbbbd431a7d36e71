/*
 * Sends finance titles to an e-commerce platform and records each title's outcome in the database.
 * Integrar checks the selection, loads the titles to send, turns each one into a Titulo with its
 * boleto PDF embedded when that is a local file, sends it through ECommerces.IntegrarTitulo, and
 * hands the returned Titulo to GravaRetornosTituloIntegrado. The two Excluir methods find the
 * stores a title or an invoice's titles are linked to, load each store's configuration into
 * _eCommerceConfiguracao and call Integrar with excluir set. All steps share one database context,
 * which is also handed to the helper classes.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosECommerce;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Titulos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ECommerces;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.IO;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Titulos
{
    using Integracoes = Jalritor.Integracoes;
    public class IntegrarTitulos
    {
        /// <summary>
        /// Helpers built here receive this same context, so changes they track on it are written by
        /// the SaveChanges calls in GravaRetornosTituloIntegrado.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Integrar passes this to ECommerces, and the Excluir methods overwrite it for each store
        /// before calling Integrar.
        /// </summary>
        private ECommerceConfiguracao _eCommerceConfiguracao;
        /// <summary>
        /// Limits the distinct titles per Integrar call and sets the chunk size in
        /// ExcluirTitulosNotaECommerces.
        /// </summary>
        private readonly int _quantidadeItensIntegracao = 25;

        /// <summary>
        /// Uses the context that is passed in, or else creates its own.
        /// </summary>
        public IntegrarTitulos(ECommerceConfiguracao eCommerceConfiguracao, DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();

            _eCommerceConfiguracao = eCommerceConfiguracao;
        }

        /// <summary>
        /// Sets no configuration; the Excluir methods fill it for each store before they call
        /// Integrar.
        /// </summary>
        public IntegrarTitulos(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }


        /// <summary>
        /// Runs its checks in order: store, distinct count, then empty list. It then processes the
        /// returned titles one at a time, so a failing title does not stop the rest. It throws one
        /// warning only after the loop, and the wording depends on origem.
        /// </summary>
        public void Integrar(List<int> codFinanceiroTitulos, OrigemIntegracao? origem, int codECommerce, bool excluir = false)
        {
            bool hasIntegracaoComFalha = false;

            if (codECommerce == 0)
                throw new RegraDeNegocioException("Selecione o e-commerce que deseja integrar.", new AttributeValidation("CodECommerce", Util.TypeNotificator.Error));

            // Repeated codes are not counted: 30 codes with 5 repeats give 25 distinct and pass,
            // while 26 distinct codes fail.
            if (codFinanceiroTitulos.Distinct().Count() > _quantidadeItensIntegracao)
                throw new RegraDeNegocioException(string.Format("Podem ser selecionados no máximo {0} diferentes títulos.", _quantidadeItensIntegracao));

            if (codFinanceiroTitulos.Count == 0)
                throw new RegraDeNegocioException("Nenhum título selecionado!");

            ConsultarTitulosIntegrar consultarTitulosIntegrar = new ConsultarTitulosIntegrar(_db);
            var titulosIntegrar = consultarTitulosIntegrar.Consultar(codFinanceiroTitulos, codECommerce, 0, _quantidadeItensIntegracao);
            string grvMensagens = string.Empty;
            Titulo titulo;
            Integracoes.ECommerces.ECommerces eCommerces = new Integracoes.ECommerces.ECommerces(_eCommerceConfiguracao);

            foreach (MV_TitulosIntegrar tit in titulosIntegrar)
            {
                titulo = PopulaTituloIntegrar(tit, excluir);

                // The Titulo that comes back is the one recorded; its MensagemErro holds either an
                // error text or EXCLUIR, and GravaRetornosTituloIntegrado handles both.
                titulo = eCommerces.IntegrarTitulo(titulo);

                grvMensagens = GravaRetornosTituloIntegrado(titulo, codECommerce);

                // Once a failure is seen the flag stays set, and later successful titles do not
                // clear it.
                if (!hasIntegracaoComFalha)
                {
                    hasIntegracaoComFalha = !string.IsNullOrEmpty(grvMensagens);
                }
            }

            if (hasIntegracaoComFalha)
            {
                // A null origin, as the Excluir methods pass, does not equal Modal and gets the
                // longer message that points to the integration screen.
                if (origem == OrigemIntegracao.Modal)
                    throw new RegraDeNegocioException("Ocorreu um erro na integração dos títulos. Verifique o erro na listagem de títulos para obter mais informações.").asWarning();

                throw new RegraDeNegocioException("Ocorreu um erro na integração dos títulos. Acesse a tela de integração de e-commerces e verifique o erro na listagem de títulos para obter mais informações.").asWarning();
            }
        }

        /// <summary>
        /// Calls Integrar once per linked store with excluir true. A failure in one store throws
        /// out of the loop, so the stores after it are not processed.
        /// </summary>
        public void ExcluirTitulosECommerces(int codFinanceiroTitulos)
        {
            List<int> codsCommerces = _db.TAB_FinanceiroTitulosECommerce.Where(titEcom => titEcom.CodFinanceiroTitulos == codFinanceiroTitulos).Select(titEcom => titEcom.CodECommerce).Distinct().ToList();

            foreach (int codigoECommerce in codsCommerces)
            {
                ConfiguracaoEcommerce configEcommerce = new ConfiguracaoEcommerce(codigoECommerce, _db);
                // Integrar reads this field, so it must be reloaded before each store's call.
                _eCommerceConfiguracao = configEcommerce.RetornaConfiguracao("");

                Integrar(new List<int>() { codFinanceiroTitulos }, null, codigoECommerce, excluir: true);
            }
        }

        public void ExcluirTitulosNotaECommerces(int codNotas)
        {
            // Gives one row for each pair of an invoice title and a linked store.
            var titulosNota = (from titEcom in _db.TAB_FinanceiroTitulosECommerce
                              join tit in _db.TAB_FinanceiroTitulos
                              on titEcom.CodFinanceiroTitulos equals tit.Cod
                              where tit.CodNotas == codNotas
                              select new
                              {
                                  CodFinanceiroTitulos = tit.Cod,
                                  CodECommerce = titEcom.CodECommerce
                              }).ToList();

            List<int> codsCommerces = titulosNota.Select(x => x.CodECommerce).Distinct().ToList();
            List<int> titulosECommerceIntegrar;

            foreach (int codigoECommerce in codsCommerces)
            {
                ConfiguracaoEcommerce configEcommerce = new ConfiguracaoEcommerce(codigoECommerce, _db);
                _eCommerceConfiguracao = configEcommerce.RetornaConfiguracao("");

                titulosECommerceIntegrar = titulosNota.Where(x => x.CodECommerce == codigoECommerce).Select(x => x.CodFinanceiroTitulos).ToList();

                // Sends the titles in chunks of 25 so each call passes the distinct-count check;
                // 60 titles go as 25, 25 and 10.
                for (int i = 0; i < titulosECommerceIntegrar.Count; i += _quantidadeItensIntegracao)
                    Integrar(titulosECommerceIntegrar.Skip(i).Take(_quantidadeItensIntegracao).ToList(), null, codigoECommerce, excluir: true);
            }
        }

        /// <summary>
        /// Builds the platform Titulo from the queried row, with ArquivoBase64 left empty unless a
        /// local PDF is found on disk.
        /// </summary>
        private Titulo PopulaTituloIntegrar(MV_TitulosIntegrar tituloIntegrar, bool excluir)
        {

            Titulo titulo = new Titulo()
            {
                CodFinanceiroTitulos = tituloIntegrar.Cod,
                CodFinanceiroTitulosECommerce = tituloIntegrar.CodFinanceiroTitulosECommerce,
                Numero = tituloIntegrar.Numero,
                DataProgramacao = tituloIntegrar.DataProgramacao,
                DataPagamento = tituloIntegrar.DataPagamento,
                Valor = tituloIntegrar.Valor,
                Observacoes = tituloIntegrar.Observacoes,
                CodigoTituloIntegracao = tituloIntegrar.CodigoTituloIntegracao,
                CodigoClienteIntegracao = tituloIntegrar.CodigoClienteIntegracao,
                Excluir = excluir,
                ArquivoBase64 = string.Empty
            };


            // The link check ignores case because of ToLower. A path whose file does not exist
            // leaves ArquivoBase64 empty without any error.
            if (!string.IsNullOrWhiteSpace(tituloIntegrar.ArquivoBoletoPDF) 
                && !tituloIntegrar.ArquivoBoletoPDF.ToLower().Contains("http://")
                && !tituloIntegrar.ArquivoBoletoPDF.ToLower().Contains("https://"))
            {
                // MapPath goes through HttpContext.Current, so this needs a running ASP.NET
                // request.
                string caminhoArquivo = HttpContext.Current.Server.MapPath("~/" + tituloIntegrar.ArquivoBoletoPDF);

                if (File.Exists(caminhoArquivo))
                {

                    byte[] pdfByte = File.ReadAllBytes(caminhoArquivo);

                    titulo.ArquivoBase64 = Convert.ToBase64String(pdfByte);
                }
            }

            return titulo;
        }

        /// <summary>
        /// Returns the title's error text, or empty on success. If MensagemErro is EXCLUIR in any
        /// case, it deletes the link row. Otherwise it saves the link and collects the platform's
        /// error and any save rejection. After saving, on the non-delete path it stamps
        /// DataIntegracao or stores the error on the saved row.
        /// </summary>
        private string GravaRetornosTituloIntegrado(Titulo titulo, int codECommerce)
        {
            TAB_FinanceiroTitulosECommerce result = null;
            DateTime dataIntegracao = DateTime.Now;
            string mensagens = string.Empty;
            string quebraLinha = Environment.NewLine;
            bool processado = false;

            if (!string.IsNullOrEmpty(titulo.MensagemErro) && titulo.MensagemErro.ToUpper() == "EXCLUIR")
            {
                ExcluirTitulo excluirTitulo = new ExcluirTitulo(_db);
                excluirTitulo.Excluir(titulo.CodFinanceiroTitulosECommerce, false);
                processado = true;
            }
            else
            {
                MV_TitulosECommerce mvTituloEcommerce = new MV_TitulosECommerce
                {
                    Cod = titulo.CodFinanceiroTitulosECommerce,
                    CodECommerce = codECommerce,
                    CodFinanceiroTitulos = titulo.CodFinanceiroTitulos,
                    CodigoTituloIntegracao = titulo.CodigoTituloIntegracao
                };

                mensagens += string.IsNullOrEmpty(mensagens) ? string.Empty : quebraLinha;

                // The platform's error becomes the first message and names the title number.
                mensagens += string.IsNullOrEmpty(titulo.MensagemErro) ? string.Empty : "Ocorreu um erro na integração do título com o e-commerce. Título [" + titulo.Numero + "]. Motivo: " + titulo.MensagemErro;

                try
                {

                    GravarTitulo gravarTitulo = new GravarTitulo(_db);
                    result = gravarTitulo.Gravar(mvTituloEcommerce, false);

                }
                catch (RegraDeNegocioException ex)
                {
                    // The rejection is appended and not thrown, so Integrar moves on to the next
                    // title. Result stays null here, so no status is written for this title.
                    mensagens += (string.IsNullOrEmpty(mensagens) ? "" : quebraLinha) + "Ocorreu um erro na integração do título com o e-commerce. Título [" + titulo.Numero + "] não vinculado com sua loja. Motivo: " + ex.Message;
                }
            }

            try
            {
                // The first save stores the deletion or the link row before its status fields are
                // set.
                _db.SaveChanges();

                if (!processado && result != null)
                {
                    // A pass sets either the integration time on success or the message, limited
                    // by TextoHelper.Substring from 0 to 1000, on failure, never both.
                    if (string.IsNullOrEmpty(mensagens)) result.DataIntegracao = dataIntegracao;
                    else result.ErroIntegracao = TextoHelper.Substring(mensagens, 0, 1000);

                    // Marks the entity as modified so the second save writes the status just set.
                    _db.Entry(result).State = System.Data.Entity.EntityState.Modified;
                    _db.SaveChanges();
                }

            }
            catch (RegraDeNegocioException ex)
            {
                // Throws a new exception with the same message and inner exception; other
                // exception types pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }

            // An empty result, including after an EXCLUIR deletion, counts as success in Integrar.
            return mensagens;
        }
    }


}
