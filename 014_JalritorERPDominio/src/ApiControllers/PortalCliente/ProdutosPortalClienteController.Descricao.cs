using System.Web.Http;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq.Expressions;
using Jalritor.Util;
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;


namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente
{
    /// <summary>
    ///     Classe para tratativas relacionadas a Portal do Cliente
    /// </summary>
    public partial class ProdutosPortalClienteController : ApiController
    {
    }
}
