/*
 * Serves the mobile client list for synchronization. It validates the request as a mobile API
 * call, builds one deferred query over customers and carriers, narrows it by the active user's
 * employee-visibility permission and by the sync date, and returns the materialized list.
 * Business-rule errors become 400 responses and any other exception a 500; both are first reported
 * through the portal error channel.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Net.Http;
using System.Web.Http;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
	public partial class ClientesMobileController : ApiController
	{		
        [Route("v2/ClientesMobile")]
        public IHttpActionResult Get_V2([FromUri]string dataUltimaSincronizacao)
        {
            // Declared outside the try so both catch blocks can pass it on; it is still null if
            // validation fails before the context is created.
            DataBaseEntities db = null;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                db = new DataBaseEntities();
                // A missing or unparsable date gives null, which selects the full-load branch
                // below.
                var data = ConversorHelper.DateNull(dataUltimaSincronizacao);
                // Gives the visibility level plus the set of employee codes the later filters test
                // against.
                var permissaoFuncionarios = new Permissao(db).PermissaoFuncionarios(true);
                var codFuncAtivo = db.UsuarioAtivo.CodFuncionarios;
                // Copied into locals so the query compares against plain values.
                var tipoAlerta = TipoOcorrencia.Alerta;
                var tipoOcorrencia = TipoOcorrencia.Ocorrencia;

                // Nothing runs here: the projection stays an IQueryable so the permission and date
                // filters below compose into it and run in one database call at the return.
                var query = from cli in db.TAB_Clientes.Where(cli => cli.Cliente == true || cli.Transportador == true)
                            select new Cliente
                            {

                                // Null foreign keys become 0 in the payload. CPF_CNPJ takes CNPJ
                                // when TipoPessoa is true and CPF otherwise. PossuiAcesso is true
                                // when the active employee is the record's seller or is linked in
                                // TAB_ClientesFuncionarios. Observacoes takes every alert,
                                // finalized or not, plus occurrences not yet finalized, because &&
                                // binds before ||.
                                Cod = cli.Cod,
                                CodBanco = cli.CodBancos ?? 0,
                                CodCidade = cli.CodCidades ?? 0,
                                CodCondicao = cli.CodCondicoes ?? 0,
                                CodNaturezaOperacao = cli.CodNaturezaOperacao ?? 0,
                                CodProdPrecoTipo = cli.CodProdutosPrecosTipos ?? 0,
                                CodProdPrecoTipoMinimo = cli.CodProdutosPrecosTiposMinimo ?? 0,
                                CodFuncionario = cli.CodVendedores ?? 0,
                                FormaPagamento = cli.FormasPagamento ?? 0,
                                Descricao = cli.Descricao,
                                NomeFantasia = cli.NomeFantasia,
                                CPF_CNPJ = (cli.TipoPessoa ?? false) ? cli.CNPJ : cli.CPF,
                                Ativo = cli.Ativo ?? false,
                                Bloqueado = cli.Bloqueado == 1,
                                IsCliente = cli.Cliente ?? false,
                                IsTransportador = cli.Transportador ?? false,
                                PossuiAcesso = (cli.CodVendedores == codFuncAtivo
                                                ||
                                                 db.TAB_ClientesFuncionarios.Any(func => func.CodFuncionarios == codFuncAtivo && func.CodClientes == cli.Cod)
                                                ),
                                DataUltimaAlteracao = cli.DataUltimaAlteracao,
                                Endereco = cli.Endereco,
                                Bairro = cli.Bairro,
                                Complemento = cli.EnderecoComplemento,
                                Numero = cli.EnderecoNumero,
                                Contato = cli.Contato,
                                Telefone =
                                 (from tel in db.TAB_Telefones
                                  where cli.Cod == tel.CodCadastro && tel.Tabela == "TAB_Clientes"
                                  select tel.Descricao).FirstOrDefault(),

                                Observacoes = (from cliOc in db.TAB_ClientesOcorrencias
                                               where
                                                   (cliOc.Tipo == tipoAlerta
                                                    ||
                                                    (cliOc.Tipo == tipoOcorrencia)
                                                    &&
                                                    (cliOc.Finalizado == false))
                                                   && cliOc.CodClientes == cli.Cod
                                               select cliOc.Texto).ToList()                                
                            };

                // Verifica se o código funcionário da sessão ativa tem acesso a este Cliente
                if (permissaoFuncionarios.PermiteVisualizarRegistros != PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios)
                {
                    if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                    {
                        // Keeps customers whose seller, or any linked employee, is in the
                        // permitted set; a null linked employee counts as 0. Carriers always pass.
                        query = query.Where(c =>
                                (c.IsCliente
                                && (permissaoFuncionarios.QueryFuncionarios.Contains(c.CodFuncionario)
                                   || db.TAB_ClientesFuncionarios.Where(func => permissaoFuncionarios.QueryFuncionarios.Contains(func.CodFuncionarios ?? 0) && func.CodClientes == c.Cod).Select(func => func.Cod).Any()))
                                || c.IsTransportador);
                    }
                    else
                    {
                        // The reverse test: keeps customers whose seller and linked employees all
                        // fall outside the set. Carriers again always pass.
                        query = query.Where(c =>
                                 (c.IsCliente
                                 && !permissaoFuncionarios.QueryFuncionarios.Contains(c.CodFuncionario)
                                 && !db.TAB_ClientesFuncionarios.Where(func => permissaoFuncionarios.QueryFuncionarios.Contains(func.CodFuncionarios ?? 0) && func.CodClientes == c.Cod).Select(func => func.Cod).Any())
                                 || c.IsTransportador);
                    }
                }
                

                // With no date, or DateTime.MinValue, the app gets a full load of active records
                // only. For example, 2024-01-10 instead returns every record changed on or after
                // that moment, inactive ones included.
                if (!data.HasValue || data <= DateTime.MinValue)
                {
                    query = query.Where(cliente => cliente.Ativo == true);
                }
                else
                {
                    query = query.Where(cliente => cliente.DataUltimaAlteracao >= data);
                }

                // ToList executes the composed query; the phone, telephone and observation
                // subqueries run inside that same statement.
                return Ok(query.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException ex)
            {
                // Reported before answering; db may be null or a context that was partly used.
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.Mobile);
                // The business-rule message goes back to the app as a 400 body.
                return BadRequest(ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.Mobile);
                return InternalServerError(ex);
            }
        }
	}
}
