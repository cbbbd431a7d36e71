/*
 * Serves a mobile GET endpoint that returns client-to-salesperson code pairs, limited by the
 * signed-in user's employee visibility permission. After the request is checked as a mobile API
 * call, one query combines each client's own salesperson with every employee linked to that
 * client. The query is then narrowed by permission mode and projected to code pairs. Business-rule
 * exceptions become 400 responses and any other exception a 500, and both are reported through
 * ApplicationError first.
 */
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class ClientesVendedoresMobileController : ApiController
    {

        [HttpGet]
        [Route("ClientesVendedoresMobile")]
        public IHttpActionResult Get_ClientesVendedores()
        {
            // Declared outside the try so both catch blocks can pass it to error reporting; if
            // validation throws, it is still null there.
            DataBaseEntities db = null;
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                db = new DataBaseEntities();

                var dtHoje = DateTime.Today;
                var permissaoFuncionarios = new Permissao(db).PermissaoFuncionarios(true);
                var codFun = db.UsuarioAtivo.CodFuncionarios;

                // Concat keeps duplicates, so a client yields one row for its main salesperson (0
                // when none) plus one per link row. Client 5 with salesperson 3 and links to 3 and
                // 7 gives (5,3), (5,3), (5,7).
                var query = db.TAB_Clientes.Select(cli => new
                {
                    CodCliente = cli.Cod,
                    CodFuncionario = (cli.CodVendedores ?? 0),
                    IsCliente = cli.Cliente ?? false,
                    IsTransportador = cli.Transportador ?? false,
                    IsFuncionario = cli.Funcionario ?? false,
                    IsFornecedor = cli.Fornecedor ?? false
                })
                .Concat(db.TAB_Clientes
                    .Join(db.TAB_ClientesFuncionarios, cli => cli.Cod, func => func.CodClientes, (cli, func)
                        => new
                        {
                            CodCliente = cli.Cod,
                            CodFuncionario = func.CodFuncionarios ?? 0,
                            IsCliente = cli.Cliente ?? false,
                            IsTransportador = cli.Transportador ?? false,
                            IsFuncionario = cli.Funcionario ?? false,
                            IsFornecedor = cli.Fornecedor ?? false
                        })
                    );

                // Because && binds tighter than ||, only customer rows are filtered here: they
                // stay if the row's employee or any employee linked to the client is in the
                // permitted list. Transporter, supplier and employee records, and the configured
                // final-consumer client, pass regardless.
                if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                {
                    query = query.Where(cli => cli.IsCliente
                        && (permissaoFuncionarios.QueryFuncionarios.Contains(cli.CodFuncionario)
                            || db.TAB_ClientesFuncionarios.Where(func => permissaoFuncionarios.QueryFuncionarios.Contains(func.CodFuncionarios ?? 0) && func.CodClientes == cli.CodCliente).Select(func => func.Cod).Any()
                            )
                        || cli.IsTransportador
                        || cli.IsFornecedor
                        || cli.IsFuncionario
                        || (db.ConfGeral.CodClientesConsumidorFinal == cli.CodCliente));
                }
                else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                {
                    // The mirror rule: a customer row is dropped if its employee or any linked
                    // employee is in the list. Any other permission mode leaves the query
                    // unfiltered.
                    query = query.Where(cli => cli.IsCliente
                        && (!permissaoFuncionarios.QueryFuncionarios.Contains(cli.CodFuncionario)
                            && !db.TAB_ClientesFuncionarios.Where(func => permissaoFuncionarios.QueryFuncionarios.Contains(func.CodFuncionarios ?? 0) && func.CodClientes == cli.CodCliente).Select(func => func.Cod).Any()
                            )
                        || cli.IsTransportador
                        || cli.IsFornecedor
                        || cli.IsFuncionario
                        || (db.ConfGeral.CodClientesConsumidorFinal == cli.CodCliente));
                }

                // ToList runs the whole query in the database, and only the two codes are sent
                // back.
                var clientesFornecedores = query
                    .Select(q => new
                    {
                        CodCliente = q.CodCliente,
                        CodFuncionario = q.CodFuncionario
                    })
                    .AsNoTracking()
                    .ToList();

                return Ok(clientesFornecedores);
            }
            catch (RegraDeNegocioException err)
            {
                // Reports the failure with its message and stack trace before the error response
                // is returned.
                new ApplicationError().EnviarErroPortal(db, err.Message, err.StackTrace);
                return BadRequest(ErrosAPI.MontaRetorno(err));

            }
            catch (Exception ex)
            {
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace);
                return InternalServerError(ex);
            }
        }

    }
}
