using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.Clientes.Entidades;
using Jalritor.ERP.Dominio.ApiControllers.Helpers;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Email.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web.Http;
using cl = Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades;
using entidades = Jalritor.ERP.Dominio.ApiControllers.Clientes.Entidades;

namespace Jalritor.ERP.Dominio
{
	namespace ApiControllers
	{
#if CLIENTESCONTROLLER_V1_REPEAT // the route prefix, the v1 actions and the answer repeat ApiControllers/ClientesController.cs, which builds
		[RoutePrefix("api")]
#endif
		public partial class ClientesController : ApiController
		{
#if CLIENTESCONTROLLER_V1_REPEAT
			[HttpGet]
			public IHttpActionResult GetClientes(int codClientes)
			{
				try
				{

					new ValidaRequisicaoApi().Validar(Request, new TipoAPI[] { TipoAPI.Mobile, TipoAPI.APICadastros });

					var db = new DataBaseEntities();

					// codClientes 0 lists every client; any other value returns at most the client
					// with that Cod.
					var entidade = db.TAB_Clientes.Where(cli => (codClientes == 0) ? true : cli.Cod == codClientes)
						.Select(cli => new entidades.Clientes()
						{
							Cod = cli.Cod,
							Descricao = cli.Descricao,
							TipoPessoa = (bool?)(cli.TipoPessoa ?? false),
							CpfCnpj = cli.TipoPessoa == true ? cli.CNPJ : cli.CPF,
							NomeFantasia = cli.NomeFantasia,
							Cliente = (bool?)(cli.Cliente ?? false),
							Fornecedor = (bool?)(cli.Fornecedor ?? false),
							Funcionario = (bool?)(cli.Funcionario ?? false),
							Transportador = (bool?)(cli.Transportador ?? false),
							InscricaoEstadual = cli.InscricaoEstadual,
							InscricaoMunicipal = cli.InscricaoMunicipal,
							Endereco = cli.Endereco,
							EnderecoNumero = cli.EnderecoNumero,
							EnderecoComplemento = cli.EnderecoComplemento,
							Bairro = cli.Bairro,
							CodCidades = (int?)(cli.CodCidades ?? 0),
							CEP = cli.CEP,
							Email = db.FUN_EmailCliente(cli.Cod, 1),
							OptantePeloSimples = (int?)(cli.OptantePeloSimples ?? 0),
							ContribuinteICMS = ((cli.ContribuinteICMS ?? 0) == 0) ? false : true,
							CodClientesAtividadeFiscal = cli.CodClientesAtividadeFiscal,
							Ativo = (bool?)(cli.Ativo ?? false),
							Sexo = ((byte?)cli.Sexo == (int?)0) ? entidades.Sexo.Masculino
								: ((byte?)cli.Sexo == (int?)1) ? entidades.Sexo.Feminino : entidades.Sexo.Não_Informado,
							Telefones = db.TAB_Telefones.Where(tel => tel.CodCadastro == cli.Cod && tel.Tabela.Equals("TAB_Clientes"))
							.Select(tel => new entidades.Telefones
							{
								Cod = tel.Cod,
								CodCliente = tel.CodCadastro ?? 0,
								CodTelefonesTipos = tel.CodTelefonesTipos ?? 1,
								Telefone = tel.Descricao,
							})
							.DefaultIfEmpty()
							.ToList()
						})
						.AsNoTracking()
						.ToList();

					return Ok(entidade);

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

			[HttpPut]
			[Route("Clientes/{id}")]
			public IHttpActionResult PutClientes(int id, [FromBody]entidades.Clientes cliente)
			{
				try
				{
					new ValidaRequisicaoApi().Validar(Request, new TipoAPI[] { TipoAPI.Mobile, TipoAPI.APICadastros });

					var model = new DataBaseEntities();

					var entidade = MontaEntidadeCliente(cliente);
					// The route id wins over any Cod sent in the body.
					entidade.Cod = id;
					entidade.Edit = true;
					// The v1 body has no field for this flag, so the stored value is carried over
					// instead of being reset to false.
					entidade.UtilizarEnderecoPrincipalCobranca = model.TAB_Clientes.Find(id).UtilizarEnderecoPrincipalCobranca.GetValueOrDefault();

					TAB_Clientes result = new GravarCliente(model)
						.Gravar(entidade, validarClienteRepetido: true, apenasValidar: true, validarCupomFiscalClientesRelacionados: false, adicionarHistorico: true);

					return Ok(MontaClienteRetorno(result));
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

			[HttpPost]
			public IHttpActionResult PostClientes([FromBody]entidades.Clientes cliente)
			{
				try
				{
					new ValidaRequisicaoApi().Validar(Request, new TipoAPI[] { TipoAPI.Mobile, TipoAPI.APICadastros });

					TAB_Clientes result;
					var model = new DataBaseEntities();

					var clienteEntidade = MontaEntidadeCliente(cliente);

					// Duplicates are matched on CPF for a natural person (TipoPessoa false) and on
					// CNPJ for a legal entity. A match ends in a 400 with the "already registered"
					// message.
					var clienteExistente = model.TAB_Clientes.FirstOrDefault(c => (
							(!clienteEntidade.TipoPessoa && c.CPF.Equals(clienteEntidade.CpfCnpj) ||
							(clienteEntidade.TipoPessoa && c.CNPJ.Equals(clienteEntidade.CpfCnpj)))
						)
					);

					if (clienteExistente == null)
					{
						clienteEntidade.Edit = false;
						// New clients start out using the main address for billing.
						clienteEntidade.UtilizarEnderecoPrincipalCobranca = true;

						result = new GravarCliente(model)
							.Gravar(clienteEntidade, validarClienteRepetido: true, apenasValidar: true, validarCupomFiscalClientesRelacionados: false, adicionarHistorico: true);

					}
					else
						throw new RegraDeNegocioException("Cliente já cadastrado. Verifique no ERP");

					return Ok(MontaClienteRetorno(result));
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
			/// Maps the v1 body to the business entity. Omitted booleans and TipoPessoa become
			/// false, and an omitted CodCidades becomes 0.
			/// </summary>
			private cl.MV_Clientes MontaEntidadeCliente(entidades.Clientes cliente)
			{

				var entidade = new cl.MV_Clientes()
				{
					Cod = cliente.Cod.GetValueOrDefault(),
					Descricao = cliente.Descricao,
					TipoPessoa = cliente.TipoPessoa.GetValueOrDefault(),
					CpfCnpj = cliente.CpfCnpj,
					NomeFantasia = cliente.NomeFantasia,
					Cliente = cliente.Cliente.GetValueOrDefault(),
					Fornecedor = cliente.Fornecedor.GetValueOrDefault(),
					Funcionario = cliente.Funcionario.GetValueOrDefault(),
					Transportador = cliente.Transportador.GetValueOrDefault(),
					InscricaoEstadual = cliente.InscricaoEstadual,
					InscricaoMunicipal = cliente.InscricaoMunicipal,
					Endereco = cliente.Endereco,
					EnderecoNumero = cliente.EnderecoNumero,
					EnderecoComplemento = cliente.EnderecoComplemento,
					Bairro = cliente.Bairro,
					CodCidades = (int)cliente.CodCidades.GetValueOrDefault(),
					CEP = cliente.CEP,
					Email = cliente.Email,
					OptantePeloSimples = cliente.OptantePeloSimples,
					ContribuinteICMS = cliente.ContribuinteICMS,
					CodClientesAtividadeFiscal = cliente.CodClientesAtividadeFiscal,
					Ativo = cliente.Ativo,
					DataNascimento = cliente.DataNascimento,
					CodVendedores = cliente.CodVendedores,
					Latitude = cliente.Latitude,
					Longitude = cliente.Longitude,
					CodAtividades = cliente.CodAtividades
				};

				if (cliente.Telefones != null)
				{
					entidade.Telefones = cliente.Telefones
						.Select(x => new cl.MV_Telefones()
						{
							Cod = x.Cod,
							CodCliente = x.CodCliente,
							CodTelefonesTipos = x.CodTelefonesTipos,
							DescricaoTelefone = x.DescricaoTelefone,
							Telefone = Regex.Replace(x.Telefone, @"(\(\d{2}\) 9) ", @"$1"),
							EnviarSMS = x.EnviarSMS,
						})
						.ToList();
				}

				if (cliente.Emails != null)
				{
					entidade.Emails = cliente.Emails.Select(x => new MV_Email
					{
						Cod = x.Cod,
						CodClientes = x.CodCliente,
						Email = x.Email,
						TipoEmail = x.Tipo,
						Descricao = x.Descricao
					}).ToList();
				}

				// Any value outside the three known ones is saved as not informed.
				switch (cliente.Sexo)
				{
					case entidades.Sexo.Masculino:
						entidade.Sexo = Repositorio.ModelERP.Sexo.Masculino;
						break;
					case entidades.Sexo.Feminino:
						entidade.Sexo = Repositorio.ModelERP.Sexo.Feminino;
						break;
					case entidades.Sexo.Não_Informado:
						entidade.Sexo = Repositorio.ModelERP.Sexo.Não_Informado;
						break;
					default:
						entidade.Sexo = Repositorio.ModelERP.Sexo.Não_Informado;
						break;
				}

				return entidade;
			}
#endif

			#region v2
			/// <summary>
			/// pageSkip and pageTake default to the first 20 clients. The date bounds are optional
			/// filters on the change and registration dates.
			/// </summary>
			[HttpGet]
			[Route("v2/Clientes")]
			public IHttpActionResult GetCliente(
				string codCpfCnpj = null,
				DateTime? dataAlteracao_max = null,
				DateTime? dataCadastro_max = null,
				DateTime? dataAlteracao_min = null,
				DateTime? dataCadastro_min = null,
				int pageSkip = 0,
				int pageTake = 20)
			{
				try
				{
					// Unlike the v1 endpoints, only APICadastros requests are accepted here;
					// Mobile is not.
					new ValidaRequisicaoApi().Validar(Request, TipoAPI.APICadastros);

					var resultadoPaginado = PesquisarClientes(codCpfCnpj,
						dataAlteracao_max, dataCadastro_max, dataAlteracao_min, dataCadastro_min, pageSkip, pageTake);

					// An empty page is answered with 400 "Nenhum Cliente encontrado." instead of
					// an empty 200.
					if (resultadoPaginado != null && !resultadoPaginado.Dados.Any())
						throw new RegraDeNegocioException("Nenhum Cliente encontrado.");

					return Ok(resultadoPaginado);
				}
				catch (RegraDeNegocioException ex)
				{
					return BadRequest(AjustaMensagemHelper.AjustaMensagemBadRequest(ex.Message));
				}
				catch (Exception ex)
				{
					return InternalServerError(ex);
				}
			}
			[HttpPut]
			[Route("v2/Clientes/{cod}")]
			public IHttpActionResult PutCliente(int cod, [FromBody]entidades.Clientes cliente)
			{
				try
				{
					// A body that cannot be bound to Clientes arrives as null. It is rejected with
					// 400 before the request is validated.
					if (cliente == null)
						throw new RegraDeNegocioException("Formato do JSON enviado inválido.");

					new ValidaRequisicaoApi().Validar(Request, TipoAPI.APICadastros);

					var model = new DataBaseEntities();
					TAB_Clientes existe = new TAB_Clientes();
					existe = model.TAB_Clientes.Find(cod);
					if (existe == null)
						throw new RegraDeNegocioException("Cliente não encontrado.");

					// The code of the stored row is used from here on, not anything sent in the
					// body.
					cliente.Cod = new int?(existe.Cod);

					var entidade = MontaEntidadeClientev2(cliente);
					entidade.Cod = cliente.Cod.GetValueOrDefault();
					entidade.Edit = true;
					entidade.TipoPessoa = existe.TipoPessoa.GetValueOrDefault(); //Valor necessário para ENDERECO_PAGAMENTO
					// Person type and tax document always come from the stored row, so this
					// endpoint never changes CPF/CNPJ or TipoPessoa.
					entidade.CpfCnpj = !entidade.TipoPessoa ? existe.CPF : existe.CNPJ;
					// From here on, a null field keeps the stored value and a sent field has its
					// accents removed. An empty string is not null, so it replaces the stored
					// value.
					if (entidade.Descricao == null)
						entidade.Descricao = existe.Descricao;
					else
						entidade.Descricao = TextoHelper.RemoveAcentos(entidade.Descricao);
					// Not copied from the stored row. The field is only marked as unchanged.
					if (entidade.NomeFantasia == null)
						entidade.NomeFantasiaModified = false;
					if (entidade.Endereco == null)
						entidade.Endereco = existe.Endereco;
					else
						entidade.Endereco = TextoHelper.RemoveAcentos(entidade.Endereco);
					// MontaEntidadeClientev2 turns an omitted city into 0 through
					// GetValueOrDefault, so 0 means "not sent" and the stored city is kept
					// instead.
					if (ConversorHelper.Int(entidade.CodCidades) == 0) // Nunca permitir inserir zerado
						entidade.CodCidades = existe.CodCidades.GetValueOrDefault();
					if (entidade.Bairro == null)
						entidade.Bairro = existe.Bairro;
					else
						entidade.Bairro = TextoHelper.RemoveAcentos(entidade.Bairro);
					if (entidade.CEP == null)
						entidade.CEP = existe.CEP;
					if (entidade.EnderecoNumero == null)
						entidade.EnderecoNumero = existe.EnderecoNumero;
					else
						entidade.EnderecoNumero = TextoHelper.RemoveAcentos(entidade.EnderecoNumero);
					if (entidade.EnderecoComplemento == null)
						entidade.EnderecoComplemento = existe.EnderecoComplemento;
					else
					{
						// The complement is cut to 60 characters before accents are removed. For
						// example, a 75-character complement keeps only its first 60.
						string limitaEnderecoComplementoTexto = TextoHelper.Substring(entidade.EnderecoComplemento, 0, 60);
						limitaEnderecoComplementoTexto = TextoHelper.RemoveAcentos(limitaEnderecoComplementoTexto);
						entidade.EnderecoComplemento = limitaEnderecoComplementoTexto;
					}
					if (entidade.PontoReferencia == null)
						entidade.PontoReferencia = existe.PontoReferencia;
					else
						entidade.PontoReferencia = TextoHelper.RemoveAcentos(entidade.PontoReferencia);

					if (entidade.EnderecoPagamento == null)
						entidade.EnderecoPagamento = existe.EnderecoPagamento;
					else
						entidade.EnderecoPagamento = TextoHelper.RemoveAcentos(entidade.EnderecoPagamento);
					if (ConversorHelper.Int(entidade.CodCidadesPagamento) == 0) // Nunca permitir inserir zerado
						entidade.CodCidadesPagamento = existe.CodCidadesPagamento.GetValueOrDefault();
					if (entidade.BairroPagamento == null)
						entidade.BairroPagamento = existe.BairroPagamento;
					else
						entidade.BairroPagamento = TextoHelper.RemoveAcentos(entidade.BairroPagamento);
					if (entidade.CEPPagamento == null)
						entidade.CEPPagamento = existe.CEPPagamento;
					if (entidade.EnderecoNumeroPagamento == null)
						entidade.EnderecoNumeroPagamento = existe.EnderecoNumeroPagamento;
					else
						entidade.EnderecoNumeroPagamento = TextoHelper.RemoveAcentos(entidade.EnderecoNumeroPagamento);
					if (entidade.EnderecoComplementoPagamento == null)
						entidade.EnderecoComplementoPagamento = existe.EnderecoComplementoPagamento;
					else
					{
						// Same 60-character cut as the main complement, applied to the billing
						// address.
						string limitaEnderecoComplementoTexto = TextoHelper.Substring(entidade.EnderecoComplementoPagamento, 0, 60);
						limitaEnderecoComplementoTexto = TextoHelper.RemoveAcentos(limitaEnderecoComplementoTexto);
						entidade.EnderecoComplementoPagamento = limitaEnderecoComplementoTexto;
					}

					// Bloqueado and Ativo count as changed only when the body actually sends them.
					if (!entidade.Bloqueado.HasValue) entidade.BloqueadoModified = false;
					if (!entidade.Ativo.HasValue) entidade.AtivoModified = false;
					// The v2 body never fills these fields, so they are all marked as unchanged
					// rather than saved with defaults.
					entidade.UtilizarEnderecoPrincipalCobrancaModified = false;
					entidade.CodClientesAtividadeFiscalModified = false;
					entidade.ClienteModified = false;
					entidade.FornecedorModified = false;
					entidade.FuncionarioModified = false;
					entidade.TransportadorModified = false;
					entidade.InscricaoEstadualModified = false;
					entidade.InscricaoMunicipalModified = false;
					entidade.OptantePeloSimplesModified = false;
					entidade.ContribuinteICMSModified = false;
					entidade.SexoModified = false;
					entidade.LatitudeModified = false;
					entidade.LongitudeModified = false;
					entidade.RGModified = false;
					entidade.EstadoCivilModified = false;
					entidade.CodAtividadesModified = false;

					TAB_Clientes result = new GravarCliente(model)
						.Gravar(entidade, true, true, false);

					return Ok(MontaClienteRetorno(result));
				}
				catch (RegraDeNegocioException ex)
				{
					return BadRequest(AjustaMensagemHelper.AjustaMensagemBadRequest(ex.Message));
				}
				catch (Exception ex)
				{
					return InternalServerError(ex);
				}
			}

			/// <summary>
			/// Builds the business entity from the v2 body, where name and addresses are nested.
			/// Fields the body leaves out stay null or 0 so PutCliente can tell them apart.
			/// </summary>
			private cl.MV_Clientes MontaEntidadeClientev2(entidades.Clientes cliente)
			{
				// Missing address objects are replaced by empty ones. Their properties read as
				// null, which makes PutCliente keep the stored address.
				if (cliente.EnderecoPrincipal == null) cliente.EnderecoPrincipal = new entidades.Enderecos();
				if (cliente.EnderecoPagamento == null) cliente.EnderecoPagamento = new entidades.Enderecos();

				var entidade = new cl.MV_Clientes()
				{
					Cod = cliente.Cod.GetValueOrDefault(),
					Descricao = cliente.Nome,
					NomeFantasia = cliente.NomeFantasia,
					Endereco = cliente.EnderecoPrincipal.Endereco,
					CodCidades = cliente.EnderecoPrincipal.CodCidades.GetValueOrDefault(),
					CEP = cliente.EnderecoPrincipal.CEP,
					Bairro = cliente.EnderecoPrincipal.Bairro,
					EnderecoNumero = cliente.EnderecoPrincipal.EnderecoNumero,
					EnderecoComplemento = cliente.EnderecoPrincipal.EnderecoComplemento,
					EnderecoComplementoPagamento = cliente.EnderecoPagamento.EnderecoComplemento,
					PontoReferencia = cliente.EnderecoPrincipal.PontoReferencia,

					EnderecoPagamento = cliente.EnderecoPagamento.Endereco,
					BairroPagamento = cliente.EnderecoPagamento.Bairro,
					EnderecoNumeroPagamento = cliente.EnderecoPagamento.EnderecoNumero,
					CEPPagamento = cliente.EnderecoPagamento.CEP,
					CodCidadesPagamento = cliente.EnderecoPagamento.CodCidades.GetValueOrDefault(),

					Bloqueado = cliente.Bloqueado,
					Ativo = cliente.Ativo,
				};

				if (cliente.Telefones != null)
				{
					entidade.Telefones = cliente.Telefones
						.Select(x => new cl.MV_Telefones()
						{
							Cod = 0, //Cod do telefone, vindo sempre 0 porque altera o telefone (não usar)
							CodCliente = cliente.Cod.GetValueOrDefault(),
							CodTelefonesTipos = x.CodTelefonesTipos,
							DescricaoTelefone = x.DescricaoTelefone != null ? x.DescricaoTelefone : "",
							Telefone = Regex.Replace(x.Telefone, @"(\(\d{2}\) 9) ", @"$1"),
							EnviarSMS = false,
						})
						.ToList();
				}

				if (cliente.Emails != null)
				{
					entidade.Emails = cliente.Emails.Select(x => new MV_Email
					{
						Cod = 0, //Cod da tabela TAB_Emails
						CodClientes = cliente.Cod.GetValueOrDefault(),
						Email = x.Email != null ? x.Email : "",
						TipoEmail = x.Tipo,
						Descricao = x.Descricao

					}).ToList();
				}

				return entidade;
			}

#if CLIENTESCONTROLLER_V1_REPEAT
			/// <summary>
			/// Builds the response from the saved row. A stored null Ativo is reported as true, and
			/// other null flags as false.
			/// </summary>
			private entidades.Clientes MontaClienteRetorno(TAB_Clientes cliente)
			{
				var clienteTelefone = cliente.TAB_Telefones.ToList();

				var entidadeRetorno = new entidades.Clientes()
				{
					Cod = cliente.Cod,
					Descricao = cliente.Descricao,
					TipoPessoa = (bool?)cliente.TipoPessoa.GetValueOrDefault(),
					CpfCnpj = cliente.TipoPessoa.GetValueOrDefault() ? cliente.CNPJ : cliente.CPF,
					NomeFantasia = cliente.NomeFantasia,
					Cliente = (bool?)cliente.Cliente.GetValueOrDefault(),
					Fornecedor = (bool?)cliente.Fornecedor.GetValueOrDefault(),
					Funcionario = (bool?)cliente.Funcionario.GetValueOrDefault(),
					Transportador = (bool?)cliente.Transportador.GetValueOrDefault(),
					InscricaoEstadual = cliente.InscricaoEstadual,
					InscricaoMunicipal = cliente.InscricaoMunicipal,
					Endereco = cliente.Endereco,
					EnderecoNumero = cliente.EnderecoNumero,
					EnderecoComplemento = cliente.EnderecoComplemento,
					Bairro = cliente.Bairro,
					CodCidades = (int?)cliente.CodCidades.GetValueOrDefault(),
					CEP = cliente.CEP,
					Email = cliente.Email,
					OptantePeloSimples = cliente.OptantePeloSimples.GetValueOrDefault(),
					ContribuinteICMS = ConversorHelper.Bool(cliente.ContribuinteICMS),
					CodClientesAtividadeFiscal = cliente.CodClientesAtividadeFiscal,
					Ativo = (bool?)cliente.Ativo.GetValueOrDefault(true),
					DataNascimento = cliente.DataNascimento,
					CodVendedores = cliente.CodVendedores,
					Latitude = cliente.Latitude,
					Longitude = cliente.Longitude,
					CodAtividades = cliente.CodAtividades,
				};

				if (cliente.TAB_Telefones != null)
				{
					// A phone without CodCadastro is attributed to this client, and one without a
					// type gets type 1.
					entidadeRetorno.Telefones = clienteTelefone
						.Select(x => new Entidades.Telefones()
						{
							Cod = x.Cod,
							CodCliente = (int)(x.CodCadastro != null ? x.CodCadastro : cliente.Cod),
							CodTelefonesTipos = (int)(x.CodTelefonesTipos != null ? x.CodTelefonesTipos : 1),
							Telefone = x.Descricao,
							DescricaoTelefone = x.DescricaoTelefone,
						})
						.ToList();
				}
				// Unknown stored values are returned as not informed.
				switch (cliente.Sexo)
				{
					case TAB_Clientes.SexoENUM.Masculino:
						entidadeRetorno.Sexo = entidades.Sexo.Masculino;
						break;
					case TAB_Clientes.SexoENUM.Feminino:
						entidadeRetorno.Sexo = entidades.Sexo.Feminino;
						break;
					case TAB_Clientes.SexoENUM.NaoInformado:
						entidadeRetorno.Sexo = entidades.Sexo.Não_Informado;
						break;
					default:
						entidadeRetorno.Sexo = entidades.Sexo.Não_Informado;
						break;
				}

				return entidadeRetorno;
			}
#endif
			#endregion
		}
	}
}
