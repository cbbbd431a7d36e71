/*
 * Looks up a taxpayer's registration with the state tax service for the mobile app through a GET
 * endpoint. After the request is validated, it picks one identifier by priority and selects a
 * company that has both a certificate password and a state registration. It then loads that
 * company's digital certificate, resolves the state abbreviation and runs the remote registration
 * query. The reply is checked for status and situation before it is returned. Business-rule
 * failures become 400 responses and anything else a 500, and both are reported to the error portal
 * first.
 */
using Evvavex.ClienteInfo.ConsultaCadastro.Sefaz;
using Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.Entidade;
using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    /// <summary>Controller para consultar o cadastro do contribuinte na sefaz</summary>
    [RoutePrefix("api")]
    public class CadastroContribuinteSefazMobileController : ApiController
    {
        /// <summary>Retorna o cadastro do contribuinte.</summary>
        /// <returns> CadastroContribuinte</returns>        
        [HttpGet]
        [Route("CadastroContribuinteSefazMobile")]
        public IHttpActionResult GetCadastroContribuinteSefazMobile([FromUri]string cnpj, [FromUri]string cpf, [FromUri]string inscricaoEstadual, [FromUri]string uf)
        {
            // Declared before the try so both catch blocks can pass it to the error report; it is
            // still null if validation throws before the context is created.
            DataBaseEntities dbEntities = null;
            try
            {
                // Runs first so an invalid request fails before any database or remote work.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                dbEntities = new DataBaseEntities();

                var consulta = new CadastroConsulta();

                // Only the first non-blank identifier is used, in the order CNPJ, CPF, state
                // registration, and the other two fields are set to empty strings. For example, a
                // call with both cnpj and cpf queries by CNPJ and sends an empty CPF.
                if (!string.IsNullOrWhiteSpace(cnpj))
                {
                    consulta.TpConsulta = CadastroConsulta.TipoConsulta.Cnpj;
                    consulta.Cnpj = cnpj;
                    consulta.Cpf = string.Empty;
                    consulta.Ie = string.Empty;
                }
                else if (!string.IsNullOrWhiteSpace(cpf))
                {
                    consulta.TpConsulta = CadastroConsulta.TipoConsulta.Cpf;
                    consulta.Cpf = cpf;
                    consulta.Cnpj = string.Empty;
                    consulta.Ie = string.Empty;
                }
                else if (!string.IsNullOrWhiteSpace(inscricaoEstadual))
                {
                    consulta.TpConsulta = CadastroConsulta.TipoConsulta.Ie;
                    consulta.Ie = inscricaoEstadual;
                    consulta.Cnpj = string.Empty;
                    consulta.Cpf = string.Empty;
                }
                else
                {
                    // Reached when all three identifiers are null, empty or whitespace; a uf value
                    // alone is not enough.
                    throw new RegraDeNegocioException("Informe o CPF ou CNPJ ou Inscrição Estadual para realizar a consulta.");
                }

                // Takes the first company whose certificate password and state registration are
                // not empty strings; no ordering is applied, so with several matches the chosen
                // company is not fixed.
                var empresa = dbEntities.TAB_Empresas.Where(emp => emp.SenhaCertificadoDigital != string.Empty && emp.InscricaoEstadual != string.Empty).FirstOrDefault();

                if (empresa == null)
                    throw new RegraDeNegocioException("Não foi possível realizar a consulta, não foi encontrado nenhuma empresa com certificado digital e com inscrição estadual.");

                // The company code and stored password locate the certificate; a null return stops
                // the request with a business-rule error.
                var certificado = CertificadoDigitalHelper.Retorna(empresa.Cod, empresa.SenhaCertificadoDigital, true, false);

                if (certificado == null)
                    throw new RegraDeNegocioException("Consulta não realizada. Certificado não encontrado ou senha informada incorreta.");

                //Busca a uf de uma cidade cadastrada para empresa.
                if (string.IsNullOrEmpty(uf))
                    consulta.SiglaUF = dbEntities.TAB_Cidades.Join(dbEntities.TAB_Empresas, cid => cid.Cod, emp => emp.CodCidades, (cid, emp) => new { cid, emp }).Where(h => h.emp.Cod == empresa.Cod).Select(h => h.cid.Estado).FirstOrDefault();
                else
                    consulta.SiglaUF = uf;

                // A non-empty uf argument wins; otherwise the state comes from the city joined to
                // the selected company through CodCidades, and a missing city or empty state ends
                // the request here.
                if (string.IsNullOrEmpty(consulta.SiglaUF))
                    throw new RegraDeNegocioException("Informe a cidade antes de realizar a consulta.");

                // Performs the remote query with the identifier, state and certificate prepared
                // above.
                var cadastro = new ConsultarCadastro().Consultar(consulta, certificado);

                // Statuses 111 and 112 are the only ones treated as a returned registration; any
                // other status fails with a message built from the status code and the reply's
                // reason text.
                if (cadastro.cStatus == 111 || cadastro.cStatus == 112)
                {
                    // Even for those statuses the record is rejected in this order: situation code
                    // 0, then a filled closure date, then a non-blank current state registration.
                    if (cadastro.CodSituacao == 0)
                        throw new RegraDeNegocioException("Cliente/Fornecedor em situação de 'NÃO HABILITADO' perante a receita."); //Não habilitado perante a receita;

                    if (cadastro.DataBaixa != null)
                        throw new RegraDeNegocioException("Cliente/Fornecedor com IE baixada na data " + cadastro.DataBaixa?.ToString("dd/MM/yyyy") + ".");//Baixada - NÃO APTA

                    if (!string.IsNullOrWhiteSpace(cadastro.IeAtual))
                        throw new RegraDeNegocioException("Você está consultando a IE antiga, a nova IE para esse cliente/fornecedor é " + cadastro.IeAtual + ".");//IE antiga
                }
                else
                {
                    throw new RegraDeNegocioException(string.Format("Atenção: {0} - {1}", cadastro.cStatus, cadastro.xMotivo));
                }

                // The full registration object reaches the client only after passing all three
                // checks.
                return Ok(cadastro);
            }
            catch (RegraDeNegocioException ex)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(dbEntities, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.ERP_JALRITOR_API);

                // Unlike the other mobile endpoints, the plain message text is the 400 body.
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(dbEntities, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.ERP_JALRITOR_API);

                // Any other failure is logged the same way and returned as a 500 carrying the
                // exception.
                return InternalServerError(ex);
            }
        }
    }
}
