/*
 * Serves the mobile API's client/supplier registry over Web API. Each action first validates the
 * request as a Mobile API call, then opens its own DataBaseEntities context. POST and PUT turn the
 * request body into an MV_Clientes through MontaEntidadeCliente, save it with GravarCliente.Gravar
 * using the same flags, and map the saved TAB_Clientes row back to the transport type through
 * MontaClienteRetorno. GET instead projects TAB_Clientes rows straight into the transport type
 * inside the query. In every action a RegraDeNegocioException becomes a 400 carrying its message,
 * and any other exception becomes a 500.
 */
using Jalritor.ERP.Dominio.ApiControllers.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
namespace Jalritor.ERP.Dominio.ApiControllers
{
    /// <summary>
    /// Controller que manipula a entidade Cliente/Fornecedor
    /// </summary>
    [RoutePrefix("api")]
    public partial class ClientesController : ApiController
    {
        /// <summary>
        /// Creates a client only if no stored row already has the same document number; otherwise
        /// it answers 400.
        /// </summary>
        [HttpPost]
        public IHttpActionResult PostClientes([FromBody] Entidades.Clientes cliente)
        {
            try
            {
                // Validation runs before any database access, so a rejected request never opens a
                // context; whatever it throws is sorted by the two catch blocks below.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                var db = new DataBaseEntities();

                var clienteEntidade = MontaEntidadeCliente(cliente);

                // The document column is chosen by TipoPessoa. With TipoPessoa false only CPF is
                // compared, and with true only CNPJ. For example, CpfCnpj "123" with TipoPessoa
                // false matches a row whose CPF is "123", whatever that row's CNPJ holds.
                TAB_Clientes clienteSalvar = db.TAB_Clientes.FirstOrDefault(c => (!clienteEntidade.TipoPessoa && c.CPF.Equals(clienteEntidade.CpfCnpj)) || (clienteEntidade.TipoPessoa && c.CNPJ.Equals(clienteEntidade.CpfCnpj)));

                if (clienteSalvar == null)
                {
                    // A new record is saved in insert mode and uses the main address for billing,
                    // since the request body carries no value for either setting.
                    clienteEntidade.Edit = false;
                    clienteEntidade.UtilizarEnderecoPrincipalCobranca = true;
                    // Gravar receives the context created above, so the save shares it with the
                    // duplicate lookup.
                    clienteSalvar = new GravarCliente(db).Gravar(clienteEntidade, true, true, false);
                }
                else
                {
                    // This exception is caught below and returned as a 400 with this message.
                    throw new RegraDeNegocioException("Cliente já cadastrado. Verifique no ERP");
                }

                // The response is built from the row Gravar returned, so it carries the stored
                // values, such as the assigned Cod, rather than the request's.
                var clienteRetorno = MontaClienteRetorno(clienteSalvar);

                return Ok(clienteRetorno);
            }
            catch (RegraDeNegocioException e)
            {
                return BadRequest(e.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e);
            }
        }

        /// <summary>
        /// Updates the client whose key is in the route, using the same save path and flags as the
        /// POST.
        /// </summary>
        [HttpPut]
        [Route("Clientes/{id}")]
        public IHttpActionResult PutClientes(int id, [FromBody] Entidades.Clientes cliente)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                var db = new DataBaseEntities();

                var clienteEntidade = MontaEntidadeCliente(cliente);

                // The route id replaces whatever Cod the body carried, so the route decides which
                // record is edited.
                clienteEntidade.Cod = id;
                clienteEntidade.Edit = true;
                // The stored billing-address setting is kept, because the body has no field for
                // it; a null stored value becomes false. If no row has this id, Find returns null
                // and the member access throws, which the general catch turns into a 500.
                clienteEntidade.UtilizarEnderecoPrincipalCobranca = db.TAB_Clientes.Find(id).UtilizarEnderecoPrincipalCobranca.GetValueOrDefault();
                var clienteSalvo = new GravarCliente(db).Gravar(clienteEntidade, true, true, false);

                var clienteRetorno = MontaClienteRetorno(clienteSalvo);

                return Ok(clienteRetorno);
            }
            catch (RegraDeNegocioException e)
            {
                return BadRequest(e.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e);
            }
        }

        /// <summary>
        /// A codClientes of 0 returns every client; any other value returns only the rows whose Cod
        /// equals it. When nothing matches, the result is an empty list with status 200.
        /// </summary>
        [HttpGet]
        public IHttpActionResult GetClientes(int codClientes)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);
                
                DataBaseEntities db = new DataBaseEntities();
                // The query is deferred and runs at the ToList below. The provider translates the
                // whole projection, including the FUN_EmailCliente call and the phone subquery.
                var clientes = from cli in db.TAB_Clientes
                               where (codClientes == 0 ? true : cli.Cod == codClientes)
                               select new Entidades.Clientes
                               {
                                   // Null flags become false, CodCidades becomes 0, and a stored
                                   // Sexo of 0 maps to Masculino, 1 to Feminino, and anything else
                                   // or null to Não_Informado. Only phones whose Tabela is
                                   // "TAB_Clientes" and whose CodCadastro is this client are
                                   // included, and a missing phone type becomes 1. A null Ativo
                                   // reads as false here but as true in MontaClienteRetorno.
                                   Cod = cli.Cod,
                                   Descricao = cli.Descricao,
                                   TipoPessoa = cli.TipoPessoa ?? false,
                                   CpfCnpj = cli.TipoPessoa == true ? cli.CNPJ : cli.CPF,
                                   NomeFantasia = cli.NomeFantasia,
                                   Cliente = cli.Cliente ?? false,
                                   Fornecedor = cli.Fornecedor ?? false,
                                   Funcionario = cli.Funcionario ?? false,
                                   Transportador = cli.Transportador ?? false,
                                   InscricaoEstadual = cli.InscricaoEstadual,
                                   InscricaoMunicipal = cli.InscricaoMunicipal,
                                   Endereco = cli.Endereco,
                                   EnderecoNumero = cli.EnderecoNumero,
                                   EnderecoComplemento = cli.EnderecoComplemento,
                                   Bairro = cli.Bairro,
                                   CodCidades = cli.CodCidades ?? 0,
                                   CEP = cli.CEP,
                                   Email = db.FUN_EmailCliente(cli.Cod, (int)TipoEmail.Geral),
                                   OptantePeloSimples = cli.OptantePeloSimples ?? 0,
                                   ContribuinteICMS = (cli.ContribuinteICMS ?? 0) == 0 ? false : true,
                                   CodClientesAtividadeFiscal = cli.CodClientesAtividadeFiscal,
                                   Ativo = cli.Ativo ?? false,
                                   Sexo = cli.Sexo == 0 ? Entidades.Sexo.Masculino : cli.Sexo == 1 ? Entidades.Sexo.Feminino : Entidades.Sexo.Não_Informado,
                                   Telefones = db.TAB_Telefones.Where(tel => tel.CodCadastro == cli.Cod && tel.Tabela.Equals("TAB_Clientes")).Select(tel => new Telefones()
                                   {
                                       Cod = tel.Cod,
                                       CodCliente = tel.CodCadastro ?? 0,
                                       CodTelefonesTipos = tel.CodTelefonesTipos ?? 1,
                                       Telefone = tel.Descricao
                                   }).ToList(),
                                   DataNascimento = cli.DataNascimento,
                                   CodVendedores = cli.CodVendedores,
                                   Latitude = cli.Latitude,
                                   Longitude = cli.Longitude,
                                   CodAtividades = cli.CodAtividades
                               };

                // Materialising here makes the query run inside the try, so database errors come
                // back as a 500.
                return Ok(clientes.ToList());
            }
            catch (RegraDeNegocioException e)
            {
                return BadRequest(e.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e);
            }
        }

        /// <summary>
        /// Copies the body field by field into the persistence model. It does not set Edit or
        /// UtilizarEnderecoPrincipalCobranca, so each caller has to set them before calling Gravar.
        /// </summary>
        private MV_Clientes MontaEntidadeCliente(Entidades.Clientes cliente)
        {
            var clienteEntidade = new MV_Clientes
            {
                Cod = cliente.Cod,
                Descricao = cliente.Descricao,
                TipoPessoa = cliente.TipoPessoa,
                CpfCnpj = cliente.CpfCnpj,
                NomeFantasia = cliente.NomeFantasia,
                Cliente = cliente.Cliente,
                Fornecedor = cliente.Fornecedor,
                Funcionario = cliente.Funcionario,
                Transportador = cliente.Transportador,
                InscricaoEstadual = cliente.InscricaoEstadual,
                InscricaoMunicipal = cliente.InscricaoMunicipal,
                Endereco = cliente.Endereco,
                EnderecoNumero = cliente.EnderecoNumero,
                EnderecoComplemento = cliente.EnderecoComplemento,
                Bairro = cliente.Bairro,
                CodCidades = cliente.CodCidades,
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

            // When the body sends no phone list, Telefones is left unset on the model instead of
            // being given an empty list.
            if (cliente.Telefones != null)
            {
                clienteEntidade.Telefones = cliente.Telefones.Select(x => new MV_Telefones()
                {
                    Cod = x.Cod,
                    CodCliente = x.CodCliente,
                    CodTelefonesTipos = x.CodTelefonesTipos,
                    Telefone = x.Telefone
                }).ToList();
            }

            // Translates between the two Sexo enums by name, and any value outside the three named
            // members becomes Não_Informado.
            switch (cliente.Sexo)
            {
                case Entidades.Sexo.Masculino:
                    clienteEntidade.Sexo = Repositorio.ModelERP.Sexo.Masculino;
                    break;
                case Entidades.Sexo.Feminino:
                    clienteEntidade.Sexo = Repositorio.ModelERP.Sexo.Feminino;
                    break;
                case Entidades.Sexo.Não_Informado:
                    clienteEntidade.Sexo = Repositorio.ModelERP.Sexo.Não_Informado;
                    break;
                default:
                    clienteEntidade.Sexo = Repositorio.ModelERP.Sexo.Não_Informado;
                    break;
            }

            return clienteEntidade;
        }

        /// <summary>
        /// Maps a stored TAB_Clientes row back to the API shape, replacing nulls with defaults so
        /// the response always has concrete flag values.
        /// </summary>
        private Entidades.Clientes MontaClienteRetorno(TAB_Clientes cliente)
        {
            // The phone navigation is read once into a list, which the projection below reuses.
            var telefones = cliente.TAB_Telefones.ToList();

            // CpfCnpj takes CNPJ when TipoPessoa is true and CPF otherwise, so a null TipoPessoa
            // is treated as an individual. A null ContribuinteICMS becomes 0 before
            // ConversorHelper.Bool converts it.
            var clienteModel = new Entidades.Clientes()
            {
                Cod = cliente.Cod,
                Descricao = cliente.Descricao,
                TipoPessoa = cliente.TipoPessoa ?? false,
                CpfCnpj = (cliente.TipoPessoa ?? false ? cliente.CNPJ : cliente.CPF),
                NomeFantasia = cliente.NomeFantasia,
                Cliente = cliente.Cliente ?? false,
                Fornecedor = cliente.Fornecedor ?? false,
                Funcionario = cliente.Funcionario ?? false,
                Transportador = cliente.Transportador ?? false,
                InscricaoEstadual = cliente.InscricaoEstadual,
                InscricaoMunicipal = cliente.InscricaoMunicipal,
                Endereco = cliente.Endereco,
                EnderecoNumero = cliente.EnderecoNumero,
                EnderecoComplemento = cliente.EnderecoComplemento,
                Bairro = cliente.Bairro,
                CodCidades = cliente.CodCidades ?? 0,
                CEP = cliente.CEP,
                Email = cliente.Email,
                OptantePeloSimples = cliente.OptantePeloSimples ?? 0,
                ContribuinteICMS = ConversorHelper.Bool(cliente.ContribuinteICMS.GetValueOrDefault()),
                CodClientesAtividadeFiscal = cliente.CodClientesAtividadeFiscal,
                Ativo = cliente.Ativo ?? true,
                DataNascimento = cliente.DataNascimento,
                CodVendedores = cliente.CodVendedores,
                Latitude = cliente.Latitude,
                Longitude = cliente.Longitude,
                CodAtividades = cliente.CodAtividades
            };

            if (cliente.TAB_Telefones != null)
            {
                // Phones without a CodCadastro take the client's own Cod, and a missing phone type
                // becomes 1, the same default GET uses.
                clienteModel.Telefones = telefones.Select(x => new Entidades.Telefones()
                {
                    Cod = x.Cod,
                    CodCliente = x.CodCadastro ?? cliente.Cod,
                    CodTelefonesTipos = x.CodTelefonesTipos ?? 1,
                    Telefone = x.Descricao
                }).ToList();
            }

            // The stored Sexo value is compared with the persistence enum members cast to byte;
            // null or any unlisted value falls to the default branch and becomes Não_Informado.
            switch (cliente.Sexo)
            {
                case (byte)Repositorio.ModelERP.Sexo.Masculino:
                    clienteModel.Sexo = Entidades.Sexo.Masculino;
                    break;
                case (byte)Repositorio.ModelERP.Sexo.Feminino:
                    clienteModel.Sexo = Entidades.Sexo.Feminino;
                    break;
                case (byte)Repositorio.ModelERP.Sexo.Não_Informado:
                    clienteModel.Sexo = Entidades.Sexo.Não_Informado;
                    break;
                default:
                    clienteModel.Sexo = Entidades.Sexo.Não_Informado;
                    break;
            }

            // The returned object always has Sexo set, while Telefones stays unset only when the
            // navigation itself was null.
            return clienteModel;
        }
    }
}
