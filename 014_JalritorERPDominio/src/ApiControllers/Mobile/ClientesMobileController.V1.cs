/*
 * Returns to a mobile device the customer and carrier records it should hold. The request is
 * validated first; then one deferred query is built over the customers table, projected into the
 * mobile Cliente shape, and narrowed either by the last-sync date or by the active flag. The query
 * runs only once, when the list is materialized. Any exception is reported through the portal
 * error channel with the same context and answered as 400 for business-rule errors or 500 for
 * anything else.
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
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public partial class ClientesMobileController : ApiController
    {
        //FLUXO: Busca as alterações novas ou todas se a dataUltimaSincronizacao for nula e envia do banco em json/ ERP 7401 - ERP 7427
        #region GET
        [Route("ClientesMobile")]
        public IHttpActionResult Get_V1([FromUri] string dataUltimaSincronizacao)
        {
            // Declared outside the try so both catch blocks can hand it to error reporting; if
            // validation throws first it is still null when reported.
            DataBaseEntities db = null;

            try
            {
                // Runs before any database work, so an invalid request never opens a context;
                // whatever it throws is handled by the catch blocks below.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                db = new DataBaseEntities();

                DateTime? data = ConversorHelper.DateNull(dataUltimaSincronizacao);

                // The current user's employee code decides which customers are returned and is
                // also stamped on every row as CodFuncionario.
                var codFuncionario = db.UsuarioAtivo.CodFuncionarios;
                var tipoAlerta = TipoOcorrencia.Alerta;
                var tipoOcorrencia = TipoOcorrencia.Ocorrencia;

                // A row qualifies if it is a customer whose salesperson is this employee or that
                // is linked to this employee in TAB_ClientesFuncionarios, or if it is a carrier,
                // whoever its salesperson is. Nullable columns are coalesced to 0 or false.
                // CPF_CNPJ takes CNPJ when TipoPessoa is true and CPF when it is false or null.
                // Telefone is the first matching phone with no ordering, so which one is returned
                // is not fixed. Observacoes keeps every alert but only unfinished occurrences.
                var clientes = db.TAB_Clientes.Where(cli => (cli.Cliente == true && (cli.CodVendedores == codFuncionario 
                                                             || db.TAB_ClientesFuncionarios.Where(func => func.CodFuncionarios == codFuncionario 
                                                                                                      && func.CodClientes == cli.Cod).Count() > 0)) 
                                                             || cli.Transportador == true)
                                                    .Select(cli => new Cliente
                                                    {
                                                        Cod = cli.Cod,
                                                        CodBanco = cli.CodBancos ?? 0,
                                                        CodCidade = cli.CodCidades ?? 0,
                                                        CodCondicao = cli.CodCondicoes ?? 0,
                                                        CodNaturezaOperacao = cli.CodNaturezaOperacao ?? 0,
                                                        CodProdPrecoTipo = cli.CodProdutosPrecosTipos ?? 0,
                                                        CodProdPrecoTipoMinimo = cli.CodProdutosPrecosTiposMinimo ?? 0,
                                                        CodFuncionario = codFuncionario ?? 0,
                                                        EhCliente = cli.Cliente ?? false,
                                                        Transportador = cli.Transportador ?? false,
                                                        FormaPagamento = cli.FormasPagamento ?? 0,
                                                        Ativo = cli.Ativo ?? false,
                                                        Bloqueado = (cli.Bloqueado == 1),
                                                        Bairro = cli.Bairro,
                                                        Complemento = cli.EnderecoComplemento,
                                                        Endereco = cli.Endereco,
                                                        Numero = cli.EnderecoNumero,
                                                        Contato = cli.Contato,
                                                        Telefone = db.TAB_Telefones.Where(tel => cli.Cod == tel.CodCadastro && tel.Tabela == "TAB_Clientes").Select(tel => tel.Descricao).FirstOrDefault(),
                                                        CPF_CNPJ = (cli.TipoPessoa ?? false) ? cli.CNPJ : cli.CPF,
                                                        DataUltimaAlteracao = cli.DataUltimaAlteracao,
                                                        Descricao = cli.Descricao,
                                                        NomeFantasia = cli.NomeFantasia,
                                                        Observacoes = db.TAB_ClientesOcorrencias.Where(cliOc => (cliOc.Tipo == tipoAlerta || (cliOc.Tipo == tipoOcorrencia && cliOc.Finalizado == false)) && cliOc.CodClientes == cli.Cod).Select(cliOc => cliOc.Texto).ToList()
                                                    });



                // With a usable date, the sync is incremental: records changed at or after that
                // instant, inactive ones included, so a deactivation still reaches the device.
                // With no date, or DateTime.MinValue, it is a full load of active records only.
                if (data != null && data > DateTime.MinValue)
                    clientes = clientes.Where(cliente => cliente.DataUltimaAlteracao >= data);
                else
                    clientes = clientes.Where(cliente => cliente.Ativo == true);

                // The query, including the phone and notes subqueries, is sent to the database
                // here.
                var retorno = clientes.AsNoTracking().ToList();

                return Ok(retorno);
            }
            catch (RegraDeNegocioException ex)
            {
                // Both catch blocks report the same way; db may be null if the failure came before
                // it was created.
                new Aplicacao.ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.BoletoVencimento);
                // Business-rule failures become a 400 whose body is built from the exception by
                // ErrosAPI.
                return BadRequest(ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.BoletoVencimento);
                // Any other failure becomes a 500 carrying the exception.
                return InternalServerError(ex);
            }
        }
        #endregion
    }
}
