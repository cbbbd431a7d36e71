/*
 * Serves a GET endpoint that lists active clients as flat records. It validates the request, then
 * runs one query against the database context that joins each client with its e-mail, phones and
 * active seller. A second in-memory pass copies each record and turns a seller or city code of 0
 * into null. Business-rule exceptions become a 400 response and any other exception a 500
 * response.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    /// <summary>
    /// Combined with the method route, the endpoint answers GET api/Calterio/Clientes.
    /// </summary>
    [RoutePrefix("api")]
    public class ClientesCalterioController : ApiController
    {
        #region Listagem

        #region Controller v1
        [Route("Calterio/Clientes")]
        [HttpGet]
        public IHttpActionResult GetClientesCalterio_V1()
        {
            // Validation runs before the try block, so anything it throws is not turned into the
            // 400 or 500 responses below.
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                // Obtém os clientes
                DataBaseEntities db = new DataBaseEntities();
                // Only clients whose Ativo is true are listed. The query runs once, at ToList.
                // After it, a second copy sets Vendedor_Codigo and Municipio_Codigo to null when
                // they are 0, so callers never receive 0 for these codes.
                var clientes =
                    (
                    from cli in db.TAB_Clientes where (bool)cli.Ativo == true
                    select new Cliente()
                    {
                        // Codigo and IdIntegracao both take cli.Cod, so the two always hold the
                        // same value.
                        Codigo          = cli.Cod,
                        IdIntegracao    = cli.Cod,
                        Nome            = cli.Descricao,
                        Fantasia        = cli.NomeFantasia,
                        CPF_CNPJ        = ((bool?) cli.TipoPessoa ?? false) == false ? cli.CPF : cli.CNPJ,
                        RG_IE           = ((bool?) cli.TipoPessoa ?? false) == false ? cli.RG : cli.InscricaoEstadual,

                        // Contatos de e-mail
                        Email           = db.FUN_EmailCliente(cli.Cod, (int)TipoEmail.NotaFiscal),

                        // Telefones
                        Fone = (from tel in db.TAB_Telefones where
                                tel.Tabela == "TAB_Clientes" && tel.CodCadastro == cli.Cod && tel.CodTelefonesTipos != 3
                                select tel.Descricao).FirstOrDefault(),
                        Celular = (from tel in db.TAB_Telefones where
                                   tel.Tabela == "TAB_Clientes" && tel.CodCadastro == cli.Cod && tel.CodTelefonesTipos == 3
                                   select tel.Descricao).FirstOrDefault(),

                        // Códigos
                        Limite_Credito      = cli.LimiteCredito,
                        Vendedor_Codigo     = (from vend in db.TAB_Funcionarios where vend.Cod == cli.CodVendedores && vend.Ativo == true select (int?) vend.Cod).FirstOrDefault(),

                        // Endereços
                        Endereco            = cli.Endereco,
                        Numero              = cli.EnderecoNumero,
                        Bairro              = cli.Bairro,
                        CEP                 = cli.CEP.Replace("-", ""),
                        Complemento         = cli.EnderecoComplemento,
                        Municipio_Codigo    = cli.CodCidades
                    }
                    )
                    .ToList<Cliente>();
                
                // Sanitiza a resposta
                clientes = clientes
                    .Select(list => new Cliente()
                    {
                        Codigo              = list.Codigo,
                        IdIntegracao        = list.IdIntegracao,
                        Nome                = list.Nome,
                        Fantasia            = list.Fantasia,
                        CPF_CNPJ            = list.CPF_CNPJ,
                        RG_IE               = list.RG_IE,
                        Email               = list.Email,
                        Fone                = list.Fone,
                        Celular             = list.Celular,
                        Limite_Credito      = list.Limite_Credito,
                        Vendedor_Codigo     = list.Vendedor_Codigo == 0 ?   null : list.Vendedor_Codigo,
                        Endereco            = list.Endereco,
                        Numero              = list.Numero,
                        Bairro              = list.Bairro,
                        CEP                 = list.CEP,
                        Complemento         = list.Complemento,
                        Municipio_Codigo    = list.Municipio_Codigo == 0 ? null : list.Municipio_Codigo,
                    })
                    .ToList<Cliente>();

                // The list can be empty when no client is active, and the response is then 200
                // with an empty array.
                return Ok(clientes);
            }
            catch (RegraDeNegocioException ex)
            {
                // Only the exception message is returned to the caller, as a 400 response.
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                // Any other failure, including database errors raised at ToList, becomes a 500
                // response that carries the exception.
                return InternalServerError(ex);
            }
        }
        #endregion

        #region Estrutura de dados

        /// <summary>
        /// DTO: Cliente
        /// </summary>
        internal class Cliente
        {
            /// <summary>
            /// This is set from the client's Cod column.
            /// </summary>
            public Int32    Codigo              { get; set; }
            public Int32    IdIntegracao        { get; set; }
            public String   Nome                { get; set; }
            public String   Fantasia            { get; set; }
            public String   CPF_CNPJ            { get; set; }
            public String   RG_IE               { get; set; }

            /// <summary>
            /// This holds the raw value stored by the setter, which may list several addresses.
            /// </summary>
            private String _Email;
            /// <summary>
            /// Reading returns only the text before the first semicolon, so a stored "a@x;b@y"
            /// comes back as "a@x". A null value stays null.
            /// </summary>
            public String   Email               { get { return this._Email?.Split(';').FirstOrDefault(); } set { this._Email = value; } }

            public String   Fone                { get; set; }
            public String   Celular             { get; set; }
            public Decimal? Limite_Credito      { get; set; }
            /// <summary>
            /// This is null when no active employee matches the client's seller code.
            /// </summary>
            public Int32?   Vendedor_Codigo     { get; set; }
            public String   Endereco            { get; set; }
            public String   Numero              { get; set; }
            public String   Bairro              { get; set; }
            /// <summary>
            /// The query strips hyphens, so "12345-678" is stored as "12345678".
            /// </summary>
            public String   CEP                 { get; set; }
            public String   Complemento         { get; set; }
            /// <summary>
            /// This comes from CodCidades, with 0 replaced by null.
            /// </summary>
            public Int32?   Municipio_Codigo    { get; set; }
        }
        #endregion

        #endregion
    }
}
