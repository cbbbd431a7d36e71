/*
 * Serves a GET endpoint that returns every row of TAB_ConfiguradorCodigoBarrasEtiquetas to mobile
 * clients as ConfiguradorCodigoBarrasEtiquetas objects. The request is validated first, then a new
 * DataBaseEntities context projects each row field by field, and the query runs only when ToList
 * is called. A RegraDeNegocioException is reported through ApplicationError.EnviarErroPortal and
 * answered with 400 and the body built by ErrosAPI.MontaRetorno. Any other exception is reported
 * the same way and answered with 500.
 */
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class ConfiguradorCodigoBarrasEtiquetasMobileController : ApiController
    {
        [HttpGet]
        [Route("ConfiguradorCodigoBarrasEtiquetasMobile")]
        public IHttpActionResult Get()
        {
            // Declared before the try so both catch blocks can pass it to EnviarErroPortal; it is
            // still null when Validar throws, because the context is created only after
            // validation.
            DataBaseEntities ctx = null;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                ctx = new DataBaseEntities();

                // CodProdutosPrecosTipos is the only field given a default here: a null column
                // value comes back as 0, while every other column is copied unchanged.
                var lConfiguradores = ctx.TAB_ConfiguradorCodigoBarrasEtiquetas.Select(conf => new ConfiguradorCodigoBarrasEtiquetas()
                {
                    Cod = conf.Cod,
                    Descricao = conf.Descricao,
                    DigitoInicialCodigoBarras = conf.DigitoInicialCodigoBarras,
                    TamanhoCodigoBarras = conf.TamanhoCodigoBarras,
                    DigitoInicialProduto = conf.DigitoInicialProduto,
                    DigitoFinalProduto = conf.DigitoFinalProduto,
                    DigitoInicialReferencia = conf.DigitoInicialReferencia,
                    DigitoFinalReferencia = conf.DigitoFinalReferencia,
                    DigitoInicialGradeLote = conf.DigitoInicialGradeLote,
                    DigitoFinalGradeLote = conf.DigitoFinalGradeLote,
                    DigitoInicialValor = conf.DigitoInicialValor,
                    DigitoFinalValor = conf.DigitoFinalValor,
                    CodProdutosPrecosTipos = conf.CodProdutosPrecosTipos ?? 0,
                    ConverterGradeCodigoExterno = conf.ConverterGradeCodigoExterno,
                    BuscaPor = conf.BuscaPor
                });

                return Ok(lConfiguradores.AsNoTracking().ToList());

            }
            catch (RegraDeNegocioException RegraEx)
            {
                new ApplicationError().EnviarErroPortal(ctx, RegraEx.Message, RegraEx.StackTrace, Aplicativo.GestaoEmpresarialMobile);

                return BadRequest(ErrosAPI.MontaRetorno(RegraEx));
            }
            catch (Exception ex)
            {
                new ApplicationError().EnviarErroPortal(ctx, ex.Message, ex.StackTrace, Aplicativo.GestaoEmpresarialMobile);

                return InternalServerError(ex);
            }
            
        }
    }
}
