using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public class ProdutosPrecosTiposEmpresasMobileController : ApiController
    {
        /// <summary>
        /// Returns only links whose company is set and is one the active user may access; rows with
        /// no company are left out. The query runs once, without change tracking.
        /// </summary>
        public IHttpActionResult Get()
        {
            // Declared before the try so both catch blocks can pass it to the portal report. It is
            // still null there when validation fails.
            Repositorio.DataBaseEntities banco = null;
            try
            {
                // Realiza a validação de empresa, cliente e usuário
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                banco = new Repositorio.DataBaseEntities();

                // Pega o código do usuário ativo
                int codUsuario = banco.UsuarioAtivo.Cod;

                // Pega as empresas as quais o usuário tem permissão
                var empresasUsuario = new Permissao(banco).Empresas(codUsuario);

                // Pega todas as relações de produtos-preços-tipos-empresas
                var produtosPrecosTiposEmpresas = banco.TAB_ProdutosPrecosTiposEmpresas

                    // Filtra pelas que são das empresas as quais o usuário tem permissão
                    .Where(ppte => empresasUsuario.Contains(ppte.CodEmpresas ?? 0) && ppte.CodEmpresas.HasValue)

                    // Formata o resultado
                    .Select(ppte => new ProdutoPrecoTipoEmpresa
                    {
                        Cod = ppte.Cod,
                        CodEmpresa = ppte.CodEmpresas.Value,
                        CodProdutoPrecoTipo = ppte.CodProdutosPrecosTipos
                    });

                // Retorna o método, renderizando o resultado
                return Ok(produtosPrecosTiposEmpresas.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException negocioEx)
            {
                // Envia erro para o Portal
                new ApplicationError().EnviarErroPortal(banco, negocioEx.Message, negocioEx.StackTrace, Util.AppPortal.Aplicativo.JalritorMobile);
                // Business-rule failures become a 400 response; any other exception falls through
                // to the 500 below.
                return BadRequest(ErrosAPI.MontaRetorno(negocioEx));
            }
            catch (Exception ex)
            {
                // Envia erro para o Portal
                new ApplicationError().EnviarErroPortal(banco, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.JalritorMobile);
                return InternalServerError(ex);
            }
        }
    }
}
