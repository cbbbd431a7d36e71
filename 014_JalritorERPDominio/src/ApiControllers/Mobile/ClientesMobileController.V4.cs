/*
 * Serves a GET endpoint that returns client and partner records for a mobile app to sync. After
 * the request is validated, the method builds one projected Entity Framework query over clients.
 * That query includes nested subqueries for the access flag, pending notes, phones, emails and
 * loyalty points. It is then narrowed by the active user's employee-visibility permission, and
 * after that by either a last-sync date or active status. The query runs once as an untracked
 * list, and both kinds of failure are reported to the portal through the same context before an
 * HTTP error is returned.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using RepModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.ApiControllers.Entidades;
using AtualizacaoDataBase.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal;
using Jalritor.Util;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using LinqKit;
using Evvavex.Serialization;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
	public partial class ClientesMobileController : ApiController
	{
		[Route("v4/ClientesMobile")]
		public IHttpActionResult Get_V4([FromUri]string dataUltimaSincronizacao)
		{
			// Declared outside the try so both catch blocks can pass it to EnviarErroPortal; it is
			// still null there if validation fails.
			DataBaseEntities db = null;

			try
			{
				// Validation runs before the context is created, so a rejected request reaches the
				// catch blocks with db null.
				new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

				db = new DataBaseEntities();

				// A null or DateTime.MinValue result selects the full active-only load further
				// down instead of the incremental one.
				DateTime? data = ConversorHelper.DateNull(dataUltimaSincronizacao);

				// Captured once, so every loyalty-point row in the translated query is compared
				// against the same day boundary.
				DateTime hoje = DateTime.Today;

				Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades.MV_PermissaoUsuarioFuncionarios permissaoFuncionarios = new Permissao(db).PermissaoFuncionarios(true);

				// GetValueOrDefault yields 0 when the user has no linked employee, so the vendor
				// and link comparisons in PossuiAcesso then only match rows stored with 0.
				int codFuncAtivo = db.UsuarioAtivo.CodFuncionarios.GetValueOrDefault();

				// Evaluated once in memory; inside the projection it acts as a constant, so points
				// are summed only when this module is in the plan and are 0 otherwise.
				bool exibePontosFidelidade = db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.PontosFidelidade);

				// Used by the Observacoes subquery: alerts are always listed, while occurrences
				// are listed only while Finalizado is false.
				var tipoAlerta = TipoOcorrencia.Alerta;
				var tipoOcorrencia = TipoOcorrencia.Ocorrencia;

				#region Consulta

				// Select only composes an IQueryable; the filters below are added onto the
				// projected type, and everything becomes one SQL statement at ToList. Nullable
				// codes default to 0, and CPF_CNPJ takes CNPJ when TipoPessoa is true and CPF
				// otherwise. PossuiAcesso is true when the client's vendor is the active employee,
				// when the client is the configured final consumer, or when a client–employee link
				// exists. Points count only positive remaining balances (Pontos minus
				// PontosRetirados) on rows valid today.
				IQueryable<Entidades.Cliente> consulta = db.TAB_Clientes.Select(
					clienteConsulta => new Entidades.Cliente()
					{
						Cod = clienteConsulta.Cod,
						CodBanco = clienteConsulta.CodBancos ?? 0,
						CodCidade = clienteConsulta.CodCidades ?? 0,
						CodCondicao = clienteConsulta.CodCondicoes ?? 0,
						CodNaturezaOperacao = clienteConsulta.CodNaturezaOperacao ?? 0,
						CodProdPrecoTipo = clienteConsulta.CodProdutosPrecosTipos ?? 0,
						CodProdPrecoTipoMinimo = clienteConsulta.CodProdutosPrecosTiposMinimo ?? 0,
						CodFuncionario = clienteConsulta.CodVendedores ?? 0,
						FormaPagamento = clienteConsulta.FormasPagamento ?? 0,
						Descricao = clienteConsulta.Descricao,
						NomeFantasia = clienteConsulta.NomeFantasia,
						CPF_CNPJ = (clienteConsulta.TipoPessoa ?? false) ? clienteConsulta.CNPJ : clienteConsulta.CPF,
						Ativo = clienteConsulta.Ativo ?? false,
						Bloqueado = clienteConsulta.Bloqueado == 1,
						IsCliente = clienteConsulta.Cliente ?? false,
						IsTransportador = clienteConsulta.Transportador ?? false,
						IsFuncionario = clienteConsulta.Funcionario ?? false,
						IsFornecedor = clienteConsulta.Fornecedor ?? false,
						PossuiAcesso = (clienteConsulta.CodVendedores == codFuncAtivo) || (db.ConfGeral.CodClientesConsumidorFinal == clienteConsulta.Cod) || db.TAB_ClientesFuncionarios.Where(func => (func.CodFuncionarios == codFuncAtivo) && (func.CodClientes == clienteConsulta.Cod)).Select(func => func.Cod).Any(),
						DataUltimaAlteracao = clienteConsulta.DataUltimaAlteracao,
						Endereco = clienteConsulta.Endereco,
						Bairro = clienteConsulta.Bairro,
						Complemento = clienteConsulta.EnderecoComplemento,
						Numero = clienteConsulta.EnderecoNumero,
						Contato = clienteConsulta.Contato,
						Observacoes = db.TAB_ClientesOcorrencias.Where(cliOc => ((cliOc.Tipo == tipoAlerta) || ((cliOc.Tipo == tipoOcorrencia) && (cliOc.Finalizado == false))) && (cliOc.CodClientes == clienteConsulta.Cod)).Select(cliOc => cliOc.Texto).ToList(),
						Telefones = db.TAB_Telefones.Where(tel => (clienteConsulta.Cod == tel.CodCadastro) && (tel.Tabela == "TAB_Clientes")).Select(tel => new Telefones()
						{
							Cod = tel.Cod,
							CodCliente = tel.CodCadastro ?? clienteConsulta.Cod,
							CodTelefonesTipos = tel.CodTelefonesTipos ?? 0,
							Telefone = tel.Descricao,
							DescricaoTelefone = tel.DescricaoTelefone
						}).ToList(),
						Emails = clienteConsulta.TAB_ClientesEmail.Select(email => new ClienteEmail()
						{
							Cod = email.Cod,
							CodCliente = email.CodClientes,
							Descricao = email.Descricao,
							Email = email.Email,
							Tipo = email.Tipo
						}).ToList(),
						PontosFidelidade = exibePontosFidelidade == true ? (db.TAB_ClientesPontosFidelidade.Where(fid => (fid.DataExpiracao >= hoje) && (fid.DataLiberacao <= hoje) && (fid.Tipo.Equals("C")) && (fid.Situacao.Equals("N")) && ((fid.Pontos - (fid.PontosRetirados ?? 0)) > 0) && (fid.CodClientes == clienteConsulta.Cod)).Select(fid => fid.Pontos - (fid.PontosRetirados ?? 0)).Sum() ?? 0) : 0,
						Latitude = clienteConsulta.Latitude,
						Longitude = clienteConsulta.Longitude,
						CREA = clienteConsulta.CREA,
						Renasem = clienteConsulta.Renasem,
						OptantePeloSimples = clienteConsulta.OptantePeloSimples ?? 0,
						DataNascimento = clienteConsulta.DataNascimento,
						CEP = clienteConsulta.CEP,
						InscricaoEstadual = clienteConsulta.InscricaoEstadual,
						CodClienteCategoria = clienteConsulta.CodClientesCategoria ?? 0,
						CodClienteGrupoEconomico = clienteConsulta.CodClientesGrupoEconomico ?? 0,
						CodClienteCanal = clienteConsulta.CodClientesCanal ?? 0,
						LimiteCredito = clienteConsulta.LimiteCredito ?? 0,
						ValidadeLimiteCredito = clienteConsulta.ValidadeLimiteCredito,
						DiasToleranciaAtrasoTitulos = (int?)clienteConsulta.ToleranciaAtrazoTitulos ?? 0,
						TipoDiasToleranciaAtrasoTitulos = (int)(clienteConsulta.TipoDiasToleranciaAtrasoTitulos ?? 0),
						TipoFrete = clienteConsulta.TipoFrete,
						CodAtividades = clienteConsulta.CodAtividades ?? 0,
						PrazoMaximo = clienteConsulta.PrazoMaximo,
						ValorFrete = clienteConsulta.ValorFrete ?? 0,
						BloquearAlteracaoTabelaPrecoAPP = clienteConsulta.BloquearAlteracaoTabelaPrecoAPP ?? false,
						TipoPessoa = clienteConsulta.TipoPessoa ?? false,
						CodClientesAtividadeFiscal = clienteConsulta.CodClientesAtividadeFiscal ?? 0,
						CodClientesSituacao = clienteConsulta.CodClientesSituacao ?? 0,
						PercentualDescontoFinanceiro = (decimal)(clienteConsulta.PercentualDescontoFinanceiro ?? 0)
					});

				#region Funcionarios

				// Users allowed to see all employees' records skip this block entirely.
				if (permissaoFuncionarios.PermiteVisualizarRegistros != PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios)
				{
					// The clients kept here are those whose vendor, or any linked employee, is in
					// QueryFuncionarios; carriers, suppliers, employees and the final consumer
					// pass regardless.
					if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
					{
						/// Neste caso se vende so para funcionarios cadastrados como clientes, possui acesso quando o mesmo esta habilitado para acesso no ERP,
						/// possui acesso caso o cliente seja fornecedor, usado para vendas de commodities etc, e possui acesso caso se o cliente for funcionario
						/// visto closed #061179
						consulta = consulta.Where(cliente => (cliente.IsCliente && (permissaoFuncionarios.QueryFuncionarios.Contains(cliente.CodFuncionario) || db.TAB_ClientesFuncionarios.Where(func => permissaoFuncionarios.QueryFuncionarios.Contains(func.CodFuncionarios ?? 0) && func.CodClientes == cliente.Cod).Select(func => func.Cod).Any())) || cliente.IsTransportador || cliente.IsFornecedor || cliente.IsFuncionario || db.ConfGeral.CodClientesConsumidorFinal == cliente.Cod);
					}
					else
					{
						// This is the inverse rule: a client is kept only when neither its vendor
						// nor any linked employee is in QueryFuncionarios, and the same other
						// categories still pass. For example, a client whose vendor is in the list
						// is dropped here but kept by the branch above.
						consulta = consulta.Where(cliente => (cliente.IsCliente && (!permissaoFuncionarios.QueryFuncionarios.Contains(cliente.CodFuncionario) && !db.TAB_ClientesFuncionarios.Where(func => permissaoFuncionarios.QueryFuncionarios.Contains(func.CodFuncionarios ?? 0) && func.CodClientes == cliente.Cod).Select(func => func.Cod).Any())) || cliente.IsTransportador || cliente.IsFornecedor || cliente.IsFuncionario || db.ConfGeral.CodClientesConsumidorFinal == cliente.Cod);
					}
				}

				#endregion

				// An incremental sync returns every row changed at or after the given date,
				// including inactive ones; without a date, only active rows are returned.
				if (data != null && data > DateTime.MinValue)
				{
					consulta = consulta.Where(cliente => cliente.DataUltimaAlteracao >= data);
				}
				else
				{
					consulta = consulta.Where(cliente => cliente.Ativo == true);
				}

				// This is the only database round-trip, and the materialized objects are not
				// tracked by the context.
				List<Entidades.Cliente> Dados = consulta.AsNoTracking().ToList();
			
				#endregion


				// The result is an empty list when no row survives the filters.
				return Ok(Dados);
			}
			catch (Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException erro)
			{
				// Business-rule failures are logged to the portal and answered with 400 and the
				// body built by ErrosAPI.MontaRetorno.
				new ApplicationError().EnviarErroPortal(db, erro.Message, erro.StackTrace, Jalritor.Util.AppPortal.Aplicativo.OsMobile);
				return BadRequest(ErrosAPI.MontaRetorno(erro));
			}
			catch (Exception erro)
			{
				// Any other exception is logged the same way and answered with 500 carrying the
				// exception.
				new ApplicationError().EnviarErroPortal(db, erro.Message, erro.StackTrace, Jalritor.Util.AppPortal.Aplicativo.OsMobile);
				return InternalServerError(erro);
			}
		}


	}
}
