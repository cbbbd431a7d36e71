/*
 * Serves the mobile app's note endpoints: one GET and two POSTs. The GET loads notes issued within
 * a day window, attaches their payments, keeps only image attachments and sets each attachment's
 * download path. The POSTs save a signature or a file sent from the device, then map the saved row
 * back into the mobile shape. That mapping carries the device's CodMobile over from the request so
 * the app can match the reply to its local record. Business-rule errors become 400 responses and
 * other exceptions become 500.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Net.Http;
using System.Web;
using System.Web.Http;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasArquivos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasAssinaturas.Entidades;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public partial class NotasMobileController : ApiController
    {
        #region GET
        //GET/api/v3/NotasMobile
        [Route("v3/NotasMobile")]
        public IHttpActionResult Get_V3([FromUri] int diasPermanencia = 0)//Parametro mantido para compatibilidade
        {
            // Forwards diasPermanencia as diaInicio with diaFim 0. The window then runs from that
            // many days ago through the end of today.
            return Get_V3(diasPermanencia, 0);
        }

        [Route("v3/NotasMobile")]
        public IHttpActionResult Get_V3([FromUri] int diaInicio, int diaFim)
        {
            // Declared outside the try so both catch blocks can pass it to error reporting; it is
            // still null if the failure happens before the context is created.
            DataBaseEntities contexto = null;
            List<Nota> notas;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                // diaInicio must be at least 1 and diaFim must not be negative. The doubled braces
                // leave a literal {0} in the interpolated string, which string.Format then fills
                // with diaInicio.
                if (diaInicio <= 0 || diaFim < 0)
                {
                    var mensagem = $"Dias de permanência dos dados não informado ou inválido ({{0}}). Informe um valor válido, maior que zero.";
                    return BadRequest(string.Format(mensagem, diaInicio));
                }

                // A diaFim of 0 becomes -1, so dataFim is tomorrow at midnight. With the exclusive
                // upper bound this covers all of today: diaInicio 7 run on a Wednesday gives last
                // Wednesday 00:00 up to, but not including, Thursday 00:00.
                if (diaFim == 0)
                    diaFim = -1;

                var dataInicio = DateTime.Today.AddDays(-diaInicio);
                //A data final deve ser hoje desconsiderando o horário. Sumiam algumas notas de hoje.
                //O servidor Postgres do mobile estava atrasado em 3 horas, então, como a query 
                //estava com a hora atual, e a notas eram geradas com hora futura pelo mobile, o
                //Postgres não inserida no banco aquela nota de hoje.
                //Para resolver o problema foi colocado para pegar desconsiderando o horário.
                var dataFim = DateTime.Today.AddDays(-diaFim);

                contexto = new DataBaseEntities();
                notas = new List<Nota>();

                // Read-uncommitted isolation lets this read run without waiting on other
                // transactions' locks, though it may see uncommitted rows. AsNoTracking keeps the
                // loaded entities out of the context's change tracking.
                using (var scope = new System.Transactions.TransactionScope(System.Transactions.TransactionScopeOption.Required, new System.Transactions.TransactionOptions { IsolationLevel = System.Transactions.IsolationLevel.ReadUncommitted }))
                {
                    notas = CarregaNotas(contexto, dataInicio, dataFim).AsNoTracking().ToList();
                    scope.Complete();
                }

                if (notas.Count > 0)
                {
                    var pagamentos = new List<NotaFormaPagamento>();

                    using (var scope = new System.Transactions.TransactionScope(System.Transactions.TransactionScopeOption.Required, new System.Transactions.TransactionOptions { IsolationLevel = System.Transactions.IsolationLevel.ReadUncommitted }))
                    {
                        // Rebuilds the note filter for the payment lookup: normal situation, a
                        // customer whose Cliente flag is true, and DataEmissao in [dataInicio,
                        // dataFim). It is passed as a query, not a list, to CarregaPagamentos.
                        var queryPagamentos = contexto.TAB_Notas
                            .Join(contexto.TAB_Clientes, n => n.CodClientes, c => c.Cod, (n, c) => new { n, c })
                            .Where(h => (h.n.Situacao == Nota.SituacaoNormal && h.c.Cliente == true) && h.n.DataEmissao >= dataInicio && h.n.DataEmissao < dataFim)
                            .Select(h => h.n);

                        pagamentos = CarregaPagamentos(contexto, queryPagamentos).AsNoTracking().ToList();

                        scope.Complete();
                    }

                    foreach (var nota in notas)
                    {
                        //Validação para enviar para o APP Android apenas imagens, ou seja
                        //Qualquer arquivo com extensão diferente de .png ; .jpeg; .jpg; .gif; .bmp
                        //Não será enviado, pois nosso app no momento só lida com fotos de notas
                        //Dessa forma, nosso usuário não vai ter dados trafegados desnecessários
                        nota.Arquivos = nota.Arquivos.Where(x => ArquivoImagem(x.NomeArquivo)).ToList();

                        // Payments are matched to a note by CodNota. The matched ones are then
                        // removed from the shared list, so each later note scans fewer entries.
                        var pagamentosDaNota = pagamentos
                            .Where(x => x.CodNota == nota.Cod).ToList();
                        nota.FormasPagamento = pagamentosDaNota;

                        foreach (var pagamento in pagamentosDaNota)
                            pagamentos.Remove(pagamento);
                    }

                    // The folder path comes from the session user's client code. Each attachment's
                    // Source is that client's folder for its note followed by the file name.
                    PathCliente pathCliente = new PathCliente(contexto.SessionUser.CodigoCliente);

                    foreach (var item in notas.SelectMany(x => x.Arquivos))
                        item.Source = pathCliente.NotasFolder(item.CodNota) + item.NomeArquivo;
                }

                // When no notes fall in the window, an empty list is returned without querying
                // payments.
                return Ok(notas);
            }
            catch (RegraDeNegocioException rg)
            {
                // The error is reported to the portal before the 400 response is built from the
                // exception.
                new ApplicationError().EnviarErroPortal(contexto, rg.Message, rg.StackTrace, Aplicativo.ABC);
                return BadRequest(ErrosAPI.MontaRetorno(rg));
            }
            catch (Exception ex)
            {
                new ApplicationError().EnviarErroPortal(contexto, ex.Message, ex.StackTrace, Aplicativo.ABC);
                return InternalServerError(ex);
            }
        }

        #endregion

        #region POST

        [HttpPost]
        [Route("NotasAssinaturasMobile")]
        public IHttpActionResult PostNotasAssinaturas([FromBody] NotaAssinatura notaAssinatura)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                var con = new DataBaseEntities();
                var _notaAssinatura = MontaEntidadeNotaAssinatura(notaAssinatura);
                // The business-rule writer receives the converted entity. Its saved row is mapped
                // back together with the original request body.
                var retorno = new RegrasDeNegocio.Nota.NotasAssinaturas.GravarNotasAssinaturas(con).Gravar(_notaAssinatura, true, true);

                return Ok(MontaRetornoNotaAssinatura(retorno, notaAssinatura));
            }
            catch (RegraDeNegocioException rg)
            {
                return BadRequest(ErrosAPI.MontaRetorno(rg));
            }
            catch (HttpResponseException ex)
            {
                // HttpResponseException is rethrown rather than caught by the general handler, so
                // Web API sends that response instead of a 500.
                throw ex;
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Copies five fields from the mobile body into the entity. CodMobile is not part of the
        /// entity and is restored from the request when building the reply.
        /// </summary>
        private MV_NotasAssinaturas MontaEntidadeNotaAssinatura(NotaAssinatura notaAssinatura)
        {
            return new MV_NotasAssinaturas()
            {
                Cod = notaAssinatura.Cod,
                CodNotas = notaAssinatura.CodNota,
                Assinado = notaAssinatura.Assinado,
                Documento = notaAssinatura.Documento,
                DataAssinatura = notaAssinatura.DataAssinatura
            };
        }

        private NotaAssinatura MontaRetornoNotaAssinatura(TAB_NotasAssinaturas tabNotasAssinaturas, NotaAssinatura notaAssinatura)
        {
            // A null save result yields a null body in the 200 response.
            if (tabNotasAssinaturas == null)
                return null;

            return new NotaAssinatura()
            {
                Cod = tabNotasAssinaturas.Cod,
                CodMobile = notaAssinatura.CodMobile,
                CodNota = tabNotasAssinaturas.CodNotas,
                CodUsuario = tabNotasAssinaturas.CodUsuarios,
                Assinado = tabNotasAssinaturas.Assinado,
                Documento = tabNotasAssinaturas.Documento,
                DataAssinatura = tabNotasAssinaturas.DataAssinatura
            };
        }

        [HttpPost]
        [Route("NotasArquivosMobile")]
        public IHttpActionResult PostNotasArquivos([FromBody] NotaArquivo notaArquivo)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                var con = new DataBaseEntities();
                // The mobile DTO is passed straight to the file writer. The returned row is turned
                // back into a NotaArquivo for the reply.
                var retorno = new GravarNotasArquivos(null).GravarArquivoMobile(notaArquivo);

                return Ok(MontaRetornoNotaArquivo(retorno, notaArquivo));
            }
            catch (RegraDeNegocioException rg)
            {
                return BadRequest(ErrosAPI.MontaRetorno(rg));
            }
            catch (HttpResponseException ex)
            {
                throw ex;
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// CodNotas is nullable here, so GetValueOrDefault gives 0 when the row has no note.
        /// CodMobile and Source are echoed from the request, not read from the row.
        /// </summary>
        private NotaArquivo MontaRetornoNotaArquivo(TAB_NotasArquivos tabNotasArquivos, NotaArquivo notaArquivo)
        {
            if (tabNotasArquivos == null)
                return null;

            return new NotaArquivo()
            {
                Cod = tabNotasArquivos.Cod,
                CodMobile = notaArquivo.CodMobile,
                CodNota = tabNotasArquivos.CodNotas.GetValueOrDefault(),
                CodUsuario = tabNotasArquivos.CodUsuarios,
                Data = tabNotasArquivos.Data,
                Descricao = tabNotasArquivos.Descricao,
                NomeArquivo = tabNotasArquivos.Arquivo,
                Source = notaArquivo.Source
            };
        }

        /// <summary>
        /// Suffix check ignoring case: "FOTO.JPG" and "a.jpeg" return true, while "nota.pdf"
        /// returns false after all five extensions fail.
        /// </summary>
        private static bool ArquivoImagem(string nomeArquivo)
        {
            var extensoesValidas = new[] { ".png", ".jpeg", ".jpg", ".gif", ".bmp" };
            foreach (var imgExt in extensoesValidas)
            {
                if (nomeArquivo.EndsWith(imgExt, StringComparison.OrdinalIgnoreCase)) return true;
            }
            return false;
        }

        #endregion
    }
}
