/*
 * Two GET endpoints list every bank with per-user flags: access, boleto issuing, and company code
 * (0 when null). Each one validates the request as mobile, reads the active user's code, projects
 * the bank rows into Banco and returns the list. The first endpoint counts only banks linked
 * directly to the user. The v2 endpoint also counts links made through the user's groups. Failures
 * are sent to the portal log.
 */
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
	[RoutePrefix("api")]
	public class BancosMobileController : ApiController
	{
		[HttpGet]
		[Route("BancosMobile")]
		public IHttpActionResult Get()
		{
			// Declared outside the try so the catch blocks can pass it to the error logger; it is
			// still null if validation throws.
			DataBaseEntities db = null;
			try
			{
				new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

				db = new DataBaseEntities();

				var codUsuario = db.UsuarioAtivo.Cod;

				var query = from banco in db.TAB_Bancos
					select new Banco
					{
						Cod = banco.Cod,
						Descricao = banco.Descricao,
						PossuiAcesso = banco.TAB_UsuariosBancos.Select(t => t.CodUsuarios).Contains(codUsuario),
						EmiteBoleto = (banco.EmiteBoleto ?? false) && (from ub in db.TAB_UsuariosBancos
											where ub.CodUsuarios == codUsuario && ub.CodBancos == banco.Cod
											select ub.EmissaoBoletos).FirstOrDefault(),
						CodEmpresa = banco.CodEmpresas ?? 0
					};

				// The query runs here without change tracking.
				var bancos = query.AsNoTracking().ToList();

				return Ok(bancos);
			}
			catch (RegraDeNegocioException err)
			{
				new ApplicationError().EnviarErroPortal(db, err.Message, err.StackTrace, Util.AppPortal.Aplicativo.PortalMobile);
				// Business-rule failures map to 400 with a body from ErrosAPI.MontaRetorno; any
				// other exception maps to 500.
				return BadRequest(ErrosAPI.MontaRetorno(err));
			}
			catch (Exception err)
			{
				new ApplicationError().EnviarErroPortal(db, err.Message, err.StackTrace, Util.AppPortal.Aplicativo.PortalMobile);
				return InternalServerError(err);
			}
		}

		[HttpGet]
		[Route("v2/BancosMobile")]
		public IHttpActionResult Get_v2()
		{
			DataBaseEntities db = null;
			try
			{
				new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

				db = new DataBaseEntities();

				var codUsuario = db.UsuarioAtivo.Cod;

				#region Query Global Emissao Boletos
				
				// A link matches if it names the user directly or, through the left join, a group
				// containing the user.
				var queryGlobalEmissaoBoleto = from ub in db.TAB_UsuariosBancos
										from ug in db.TAB_UsuariosGruposUsuarios.Where(ug => ug.CodUsuariosGrupos == ub.CodUsuariosGrupos).DefaultIfEmpty()
										where ub.CodUsuarios == codUsuario
										|| ug.CodUsuarios == codUsuario
										select ub;

				#endregion

				// Distinct bank codes the user reaches by either path.
				var bancoPossuiAcesso = queryGlobalEmissaoBoleto.Select(ub => ub.CodBancos).Distinct();

				var query = from banco in db.TAB_Bancos
					select new Banco
					{
						Cod = banco.Cod,
						Descricao = banco.Descricao,
						PossuiAcesso = bancoPossuiAcesso.Contains(banco.Cod),
						EmiteBoleto = (banco.EmiteBoleto ?? false) && queryGlobalEmissaoBoleto.Any(ub => ub.CodBancos == banco.Cod && ub.EmissaoBoletos),
						CodEmpresa = banco.CodEmpresas ?? 0
					};

				var bancos = query.AsNoTracking().ToList();

				return Ok(bancos);
			}
			catch (RegraDeNegocioException err)
			{
				new ApplicationError().EnviarErroPortal(db, err.Message, err.StackTrace, Util.AppPortal.Aplicativo.PortalMobile);
				return BadRequest(ErrosAPI.MontaRetorno(err));
			}
			catch (Exception err)
			{
				new ApplicationError().EnviarErroPortal(db, err.Message, err.StackTrace, Util.AppPortal.Aplicativo.PortalMobile);
				return InternalServerError(err);
			}
		}
	}
}
