/*
 * Lists every company in TAB_Empresas for mobile clients and marks which ones the user from
 * db.UsuarioAtivo may access. Once the request passes mobile validation, that user's code is
 * passed to Permissao.QueryEmpresas, and the result is tested for each company inside the
 * projection. Companies outside that set are still returned, but with PossuiAcesso false and no
 * certificate data. Errors are reported and turned into 400 or 500 responses in the same way as in
 * the other mobile controllers.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    using Jalritor.ERP.Dominio.Aplicacao;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
    using System;
    using System.Data.Entity;
    using System.Linq;
    using System.Web.Http;
    using Util.AppPortal;
    using Util.UI.Mensagens.Exception;

    public class EmpresasMobileController : ApiController
    {
        public IHttpActionResult Get()
        {
            DataBaseEntities db = null;
            try
            {
                new ValidaRequisicaoApi().Validar(base.Request, TipoAPI.Mobile);
                
                db = new DataBaseEntities();

                var codUsuarioAtivo = db.UsuarioAtivo.Cod;

                var empresasComAcesso = new Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Permissao(db).QueryEmpresas(codUsuarioAtivo);

                var dados = db.TAB_Empresas
                .Select(e => new Empresa()
                {
                    Cod = e.Cod,
                    Descricao = e.Descricao,
                    CodProdPrecoTipoMinimo = e.CodProdutosPrecosTiposMinimo ?? 0,
                    PossuiAcesso =  empresasComAcesso.Contains(e.Cod),
                    Bairro = e.Bairro,
                    CEP = e.CEP,
                    Cidade = e.TAB_Cidades.Descricao,
                    CNPJ = e.CNPJ,
                    Email = e.Email,
                    Endereço = e.Endereco,
                    IE = e.InscricaoEstadual,
                    Telefone = e.Telefone,
                    UF = e.TAB_Cidades.Estado,
                    Numero = e.EnderecoNr,
                    EspeciePadraoTransportador = e.EspeciePadraoTransportador,
                    NaturezasOperacoesBloqueadas = db.TAB_EmpresasNaturezaOperacao.Where(nat => nat.CodEmpresas == e.Cod)
                    .Select(nat => new EmpresaNaturezasOperacoesBloqueadas()
                    {
                        Cod = nat.Cod,
                        CodEmpresas = nat.CodEmpresas,
                        CodNaturezaOperacao = nat.CodNaturezaOperacao
                    }).ToList(),
                    SenhaCertificadoDigital = empresasComAcesso.Contains(e.Cod) ? e.SenhaCertificadoDigital : null,
                    CertificadoDigitalBytes = empresasComAcesso.Contains(e.Cod) ? e.CertificadoDigitalBytes : null,
                    CodMatriz = e.CodMatriz ?? 0,
                    CodCidades = e.CodCidades ?? 0,
                });
                
                // ToList runs the whole projection here, inside the try, so database errors reach
                // the catch blocks below instead of surfacing after the action has returned.
                return Ok(dados.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException ex)
            {
                new Jalritor.ERP.Dominio.Aplicacao.ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.AppPortalMobile);  //Envia captura web....
                return BadRequest(ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                new Jalritor.ERP.Dominio.Aplicacao.ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.AppPortalMobile);  //Envia captura web....
                return InternalServerError(ex);
            }
        }
    }//fim classe
}//fim namespace
