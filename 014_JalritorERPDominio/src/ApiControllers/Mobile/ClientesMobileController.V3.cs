/*
 * Returns the client records the mobile app syncs. It first validates the call as a mobile API
 * request, then composes one Entity Framework query that projects each TAB_Clientes row into a
 * Cliente with its phones, observations, loyalty points and emails. That query is narrowed by the
 * active user's employee-visibility permission and by the sync date, then run once. Business-rule
 * failures become a 400 with a formatted body and any other exception a 500, and both are first
 * sent to the portal error log.
 */
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;
using AtualizacaoDataBase.Enumerados;
using Jalritor.ERP.Dominio.ApiControllers.Entidades;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public partial class ClientesMobileController : ApiController
    {
        /// <summary>
        /// The date comes from the query string; a null result or DateTime.MinValue means a full
        /// load, and anything else means an incremental load.
        /// </summary>
        [Route("v3/ClientesMobile")]
        public IHttpActionResult Get_V3([FromUri]string dataUltimaSincronizacao)
        {
            // Declared outside the try so both catch blocks can pass it to the error reporter; it
            // is still null there if validation fails before the context is created.
            DataBaseEntities db = null;

            IHttpActionResult actionResult;
            try
            {
                // Runs before any database work, so a rejected request never opens a context.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                db = new DataBaseEntities();

                // Converted once here; its null or minimum value decides the final filter near the
                // end of the method.
                var data = ConversorHelper.DateNull(dataUltimaSincronizacao);
                var hoje = DateTime.Today;
                // Computed once; its QueryFuncionarios is embedded inside the visibility filters
                // that are applied further down.
                var permissaoFuncionarios = new Permissao(db).PermissaoFuncionarios(true);
                var codFuncAtivo = db.UsuarioAtivo.CodFuncionarios;
                // When the plan module is off, every client gets 0 loyalty points and the points
                // subquery is not used.
                var exibePontosFidelidade = db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.Catalogo360);
                // The enum values are kept in locals so the LINQ expression compares against
                // captured values instead of member accesses.
                var tipoAlerta = TipoOcorrencia.Alerta;
                var tipoOcorrencia = TipoOcorrencia.Ocorrencia;

                // Nothing runs here: this only builds an IQueryable, and the nested subqueries all
                // execute together at ToList. PossuiAcesso is true when the active employee is the
                // client's seller, the client is the configured final consumer, or a
                // TAB_ClientesFuncionarios link exists. Observacoes keeps every alert but only
                // unfinished occurrences. PontosFidelidade sums the remaining points of type C,
                // situation N entries valid today; for example, Pontos 100 with 30 withdrawn adds
                // 70. An empty sum falls back to 0, and nullable codes default to 0.
                var clientes = db.TAB_Clientes.Select(cli => new Cliente
                {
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
                    CPF_CNPJ = cli.TipoPessoa == true ? cli.CNPJ : cli.CPF,
                    Ativo = cli.Ativo ?? false,
                    Bloqueado = cli.Bloqueado == 1,
                    IsCliente = cli.Cliente ?? false,
                    IsTransportador = cli.Transportador ?? false,
                    IsFuncionario = cli.Funcionario ?? false,
                    IsFornecedor = cli.Fornecedor ?? false,
                    PossuiAcesso = codFuncAtivo == cli.CodVendedores || db.ConfGeral.CodClientesConsumidorFinal == cli.Cod || db.TAB_ClientesFuncionarios.Where(func => func.CodFuncionarios == codFuncAtivo && func.CodClientes == cli.Cod).Select(func => func.Cod).Any(),
                    DataUltimaAlteracao = cli.DataUltimaAlteracao,
                    Endereco = cli.Endereco,
                    Bairro = cli.Bairro,
                    Complemento = cli.EnderecoComplemento,
                    Numero = cli.EnderecoNumero,
                    Contato = cli.Contato,
                    Observacoes =
                        db.TAB_ClientesOcorrencias.Where(cliOc =>
                                (cliOc.Tipo == tipoAlerta || (cliOc.Tipo == tipoOcorrencia && cliOc.Finalizado == false)) &&
                                cliOc.CodClientes == cli.Cod)
                            .Select(cliOc => cliOc.Texto)
                            .ToList(),
                    Telefones = db.TAB_Telefones.Where(tel => cli.Cod == tel.CodCadastro && tel.Tabela == "TAB_Clientes").Select(tel => new Telefones
                    {
                        Cod = tel.Cod,
                        CodCliente = tel.CodCadastro ?? cli.Cod,
                        CodTelefonesTipos = tel.CodTelefonesTipos ?? 0,
                        Telefone = tel.Descricao
                    }).ToList(),
                    PontosFidelidade = exibePontosFidelidade == true ? db.TAB_ClientesPontosFidelidade.Where(fid =>
                        fid.DataExpiracao >= hoje && fid.DataLiberacao <= hoje && fid.Tipo.Equals("C") && fid.Situacao.Equals("N") && fid.Pontos - (fid.PontosRetirados ?? 0m) > 0 && fid.CodClientes == cli.Cod).Select(fid => fid.Pontos - (fid.PontosRetirados ?? 0m)).Sum() ?? 0m : 0m,
                    Latitude = cli.Latitude,
                    Longitude = cli.Longitude,
                    CREA = cli.CREA,
                    Renasem = cli.Renasem,
                    OptantePeloSimples = cli.OptantePeloSimples ?? 0,
                    Email = db.FUN_EmailCliente(cli.Cod, (int)TipoEmail.Geral),
                    EmailNfe = db.FUN_EmailCliente(cli.Cod, (int)TipoEmail.NotaFiscal),
                    DataNascimento = cli.DataNascimento,
                    CEP = cli.CEP,
                    InscricaoEstadual = cli.InscricaoEstadual,
                    CodClienteCategoria = cli.CodClientesCategoria ?? 0,
                    CodClienteGrupoEconomico = cli.CodClientesGrupoEconomico ?? 0,
                    CodClienteCanal = cli.CodClientesCanal ?? 0,
                    LimiteCredito = cli.LimiteCredito ?? 0m,
                    ValidadeLimiteCredito = cli.ValidadeLimiteCredito,
                    DiasToleranciaAtrasoTitulos = (int?)cli.ToleranciaAtrazoTitulos ?? 0,
                    TipoDiasToleranciaAtrasoTitulos = cli.TipoDiasToleranciaAtrasoTitulos ?? 0,
                    TipoFrete = cli.TipoFrete,
                    CodAtividades = cli.CodAtividades ?? 0,
                    PrazoMaximo = cli.PrazoMaximo,
                    ValorFrete = cli.ValorFrete ?? 0m,
                    BloquearAlteracaoTabelaPrecoAPP = cli.BloquearAlteracaoTabelaPrecoAPP ?? false
                });

                // With the all-employees permission no visibility filter is added.
                if (permissaoFuncionarios.PermiteVisualizarRegistros != PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios)
                {
                    // Transporters, suppliers, employees and the final-consumer record pass both
                    // branches regardless of seller.
                    if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                    {
                        // A client is kept when its seller is an allowed employee or it is linked
                        // to one; a client with no seller has CodFuncionario 0 and depends on the
                        // link or on 0 being in the list.
                        clientes = clientes.Where(cliente => (cliente.IsCliente && (permissaoFuncionarios.QueryFuncionarios.Contains(cliente.CodFuncionario) || db.TAB_ClientesFuncionarios.Where(func => permissaoFuncionarios.QueryFuncionarios.Contains(func.CodFuncionarios ?? 0) && func.CodClientes == cliente.Cod).Select(func => func.Cod).Any()) ||
                        cliente.IsTransportador || cliente.IsFornecedor || cliente.IsFuncionario) || db.ConfGeral.CodClientesConsumidorFinal == cliente.Cod);
                    }
                    else
                    {
                        // A client is kept only when its seller is outside the allowed list and it
                        // is linked to an allowed employee.
                        clientes = clientes.Where(cliente => (cliente.IsCliente && (!permissaoFuncionarios.QueryFuncionarios.Contains(cliente.CodFuncionario) && db.TAB_ClientesFuncionarios.Where(func => permissaoFuncionarios.QueryFuncionarios.Contains(func.CodFuncionarios ?? 0) && func.CodClientes == cliente.Cod).Select(func => func.Cod).Any()) ||
                        cliente.IsTransportador || cliente.IsFornecedor || cliente.IsFuncionario) || db.ConfGeral.CodClientesConsumidorFinal == cliente.Cod);
                    }
                }
                // A full load sends only active records. An incremental load sends every record
                // changed on or after the date, including inactive ones, so deactivations also
                // reach the device.
                if (data == null || data <= DateTime.MinValue)
                    clientes = clientes.Where(cliente => cliente.Ativo == true);
                else
                    clientes = clientes.Where(cliente => cliente.DataUltimaAlteracao >= data);

                // This is the single point where SQL runs. AsNoTracking keeps the projected
                // results out of the context's change tracking.
                var retorno = clientes.AsNoTracking().ToList();
                actionResult = Ok(retorno);
            }
            catch (RegraDeNegocioException e)
            {
                // db can be null here when validation failed, so the reporter receives that null.
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Aplicativo.Win7_Mobile);
                actionResult = BadRequest(ErrosAPI.MontaRetorno(e));
            }
            catch (Exception e)
            {
                // Any failure other than a business rule, including query translation errors, ends
                // up here.
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Aplicativo.Win7_Mobile);
                actionResult = InternalServerError(e);
            }

            // Exactly one of Ok, BadRequest or InternalServerError is assigned before this return.
            return actionResult;
        }
    }
}
