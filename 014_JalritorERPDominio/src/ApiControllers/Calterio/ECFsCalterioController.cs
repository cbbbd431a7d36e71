/*
 * Serves ECF records under Calterio/ECFs: GET lists one company's records, while POST creates and
 * PUT updates them through GravarECF. Each action validates the request before its try block, so a
 * validation failure is not handled by the catches below. A RegraDeNegocioException becomes a 400
 * with its message, and any other exception becomes a 500. GET reshapes the rows into the nested
 * ECF class, which writes dates as strings and flags as 1 or 0.
 */
using Newtonsoft.Json;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECF;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Web.Http;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [RoutePrefix("api")]
    public class ECFsCalterioController : ApiController
    {
        [HttpGet, Route("Calterio/ECFs")]
        public IHttpActionResult GetECFsCalterio_V1([FromUri]int codEmpresa)
        {
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                var context = new DataBaseEntities();
                var listaDados = new ConsultarECF(context).CarregarDados("", SortDirection.Descending);

                // The filter is applied before ToList, so a codEmpresa that matches no row yields
                // an empty list with a 200, not an error.
                listaDados = listaDados.Where(x => x.CodEmpresas == codEmpresa);

                // The raw values go into the underscore properties because the formatted
                // properties have no setters. ToList executes the query inside the try, so query
                // errors become a 500.
                var listaRetorno = listaDados.Select(qry => new ECF {
                    Cod = qry.Cod,
                    _DataCadastro = qry.DataCadastro,
                    _DataDesativacao = qry.DataDesativacao,
                    Descricao = qry.Descricao,
                    CodEmpresas = qry.CodEmpresas,
                    _DataInstalacaoSoftwareBasico = qry.DataInstalacaoSoftwareBasico,
                    HoraInstalacaoSoftwareBasico = qry.HoraInstalacaoSoftwareBasico,
                    NumeroSerie = qry.NumeroSerie,
                    CodECFVersoes = qry.CodECFVersoes,
                    _IncideAcrescimoDescontoISS = qry.IncideAcrescimoDescontoISS,
                    _MFDAdicional = qry.MFDAdicional,
                    _DataFalhaEnvioArquivoEstoqueFisco = qry.DataFalhaEnvioArquivoEstoqueFisco,
                    NumeroECF = qry.NumeroECF
                }).ToList();

                return Ok(listaRetorno);
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }
        [HttpPost, Route("Calterio/ECFs")]
        public IHttpActionResult PostECFsCalterio_V1([FromBody]MV_ECF ecf)
        {
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                var context = new DataBaseEntities();
                var ecfRetorno = new GravarECF(context).Gravar(ecf, true);

                // The saved record is reduced to its code, its formatted registration date and its
                // description; no other field is returned.
                return Ok(new
                {
                    Cod = ecfRetorno.Cod,
                    DataCadastro = FormatHelper.Data(ecfRetorno.DataCadastro),
                    Descricao = ecfRetorno.Descricao
                });
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        [HttpPut, Route("Calterio/ECFs/{id}")]
        public IHttpActionResult PutECFsCalterio_V1(int id, [FromBody]MV_ECF ecf)
        {
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                var context = new DataBaseEntities();

                // The route id overrides any Cod sent in the body, and Editar is set here as well.
                // If the body is missing, ecf is null and this assignment throws inside the try,
                // which gives a 500.
                ecf.Cod = id;
                ecf.Editar = true;

                var ecfRetorno = new GravarECF(context).Gravar(ecf, true);

                return Ok(new
                {
                    Cod = ecfRetorno.Cod,
                    DataCadastro = FormatHelper.Data(ecfRetorno.DataCadastro),
                    Descricao = ecfRetorno.Descricao
                });
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Output shape for GET. Each raw value is kept in a JsonIgnore property with a leading
        /// underscore and is exposed through a read-only getter, so Json.NET writes only the
        /// converted form.
        /// </summary>
        internal class ECF
        {
            public int Cod { get; set; }
            public string DataCadastro { get { return FormatHelper.Data(_DataCadastro); } }
            public string DataDesativacao { get { return FormatHelper.Data(_DataDesativacao); } }
            public string Descricao { get; set; }
            public int CodEmpresas { get; set; }
            public string DataInstalacaoSoftwareBasico { get { return FormatHelper.Data(_DataInstalacaoSoftwareBasico); } }
            public TimeSpan? HoraInstalacaoSoftwareBasico { get; set; }
            public string NumeroSerie { get; set; }
            public int CodECFVersoes { get; set; }
            /// <summary>
            /// For example, when _IncideAcrescimoDescontoISS is true this is serialized as 1, and
            /// when it is false as 0; MFDAdicional works the same way.
            /// </summary>
            public int IncideAcrescimoDescontoISS { get { return _IncideAcrescimoDescontoISS ? 1 : 0; } }
            public int MFDAdicional { get { return _MFDAdicional ? 1 : 0; } }
            public string DataFalhaEnvioArquivoEstoqueFisco { get { return FormatHelper.Data(_DataFalhaEnvioArquivoEstoqueFisco); } }
            public int NumeroECF { get; set; }

            /// <summary>
            /// Without JsonIgnore, each field would be written twice, once raw and once converted.
            /// </summary>
            [JsonIgnore]
            public bool _IncideAcrescimoDescontoISS { get; set; }
            [JsonIgnore]
            public bool _MFDAdicional { get; set; }
            [JsonIgnore]
            public DateTime? _DataCadastro { get; set; }
            [JsonIgnore]
            public DateTime? _DataDesativacao { get; set; }
            [JsonIgnore]
            public DateTime? _DataInstalacaoSoftwareBasico { get; set; }
            [JsonIgnore]
            public DateTime? _DataFalhaEnvioArquivoEstoqueFisco { get; set; }
        }
    }
}
