/*
 * Serves two read-only GET endpoints for a customer portal. One returns customers with city, state
 * and one email for a comma-separated list of codes. The other returns a filtered, ranked page of
 * active customers plus the total match count for a combo box. Each action first validates the
 * request with ValidaRequisicaoApi, then builds an Entity Framework query in a private helper and
 * materializes it. Business-rule exceptions become 400 responses and any other exception becomes
 * 500.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.SqlServer;
using System.Linq;
using System.Web.Http;
using LinqKit;
using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente{

    [RoutePrefix("api")]
    public class ClientesPortalClienteController : ApiController{       
        
        [HttpGet]
        [Route("ClientesPortalCliente")]
        public IHttpActionResult GetClientes_V1([FromUri]string codigosClientes){           
            DataBaseEntities db = null;
            // Turns the query text into integer codes, so "3,7" becomes [3, 7].
            List<int> listaCodClientes = Array.ConvertAll(codigosClientes.Split(','), int.Parse).ToList();
            try {                
                new ValidaRequisicaoApi().Validar(this.Request, TipoAPI.PortalCliente);
                
                db = new DataBaseEntities();
                IQueryable<Entidades.Clientes> queryClientes =  GetQueryClientes(db, listaCodClientes);
                return Ok(queryClientes.ToList());
            } catch (RegraDeNegocioException rr) {
                return BadRequest(rr.Message);
            } catch (Exception ex) {
                return InternalServerError(ex);
            }            
        }

        [HttpGet]
        [Route("ClientesComboBoxPortalCliente")]
        public IHttpActionResult GetClientesComboBox_V1([FromUri]string filtro, [FromUri]int numeroItens, [FromUri]int tamanhoPagina) {
            DataBaseEntities db = null;
            try {
                new ValidaRequisicaoApi().Validar(this.Request, TipoAPI.PortalCliente);
                
                db = new DataBaseEntities();
                var data = GetClientesComboBox(db, filtro, numeroItens, tamanhoPagina);
                return Ok(data);
            } catch (RegraDeNegocioException rr) {
                return BadRequest(rr.Message);
            } catch (Exception ex) {
                return InternalServerError(ex);
            }
        }

        #region Métodos Privados
        private IQueryable<Entidades.Clientes> GetQueryClientes(DataBaseEntities db, List<int> codClientes){                               

            // The cities join is an inner join, so a customer whose city code has no match is left
            // out. The email subquery with Take(1) and DefaultIfEmpty keeps at most one email per
            // customer, the one with the lowest Tipo. A customer with no email still appears, with
            // Email null.
            var data = (from cli in db.TAB_Clientes
                        join cid in db.TAB_Cidades on cli.CodCidades equals cid.Cod
                        from em in db.TAB_ClientesEmail
                                .Where(x => cli.Cod == x.CodClientes)
                                .OrderBy(x => x.Tipo)
                                .Take(1)
                                .DefaultIfEmpty()
                        select new Entidades.Clientes{
                            Cod = cli.Cod,
                            Descricao = cli.Descricao,
                            CNPJ = cli.CNPJ,
                            CPF = cli.CPF,
                            TipoPessoa = cli.TipoPessoa,
                            Email = em.Email,
                            Cidade = cid.Descricao,
                            UF = cid.Estado
                        }
                      );
            
            // Starts from an always-true predicate so conditions can be ANDed on. With an empty
            // code list no condition is added and every customer passing the join is returned.
            // AsExpandable lets LinqKit expand the predicate into SQL.
            var queryData = PredicateBuilder.True<Entidades.Clientes>();                        
            
            if (codClientes.Count > 0)
                queryData = queryData.And(x => codClientes.Contains(x.Cod));
            if(queryData != null)
                data = data.AsExpandable().Where(queryData);
            return data;                      
        }

        private ClientesComboBox GetClientesComboBox(DataBaseEntities db, string filtro, int numeroItens, int tamanhoPagina) {
            var clientesComboBox = new ClientesComboBox();            
            var count = 0;
            // Integer division turns the count of items already loaded into a whole page index:
            // numeroItens 25 and tamanhoPagina 10 give page 2, so rows 20 to 29 are taken. A
            // tamanhoPagina of zero throws DivideByZeroException, which the caller returns as 500.
            var page = numeroItens / tamanhoPagina;

            var query = db.TAB_Clientes.Where(cli => cli.Ativo == true)
                        .Select(cli => new Entidades.Clientes() {
                            Cod = cli.Cod,
                            Descricao = cli.Descricao,
                            NomeFantasia = cli.NomeFantasia
                        });

            var queryData = PredicateBuilder.True<Entidades.Clientes>();            
            
            // A customer matches when the filter text appears in its code as text, its description
            // or its trade name.
            if (!string.IsNullOrEmpty(filtro))
                queryData = queryData.And(x => x.Cod.ToString().Contains(filtro) || x.Descricao.Contains(filtro) || x.NomeFantasia.Contains(filtro));

            query = query.AsExpandable().Where(queryData);

            // PatIndex returns 1 when the value starts with the filter and 0 otherwise, so
            // descending order puts prefix matches first. A numeric filter ranks on the code: with
            // "12", code 123 comes before 512. Other filters rank on the description, with ties
            // ordered alphabetically.
            if(ConversorHelper.IsNumeric(filtro))
                query = query.OrderByDescending(x => SqlFunctions.PatIndex(filtro + "%", x.Cod.ToString())).ThenBy(x => x.Cod);
            else
                query = query.OrderByDescending(x => SqlFunctions.PatIndex(filtro + "%", x.Descricao)).ThenBy(x => x.Descricao);

            // Counted before Skip and Take so TotalRegistros holds every filtered match, not just
            // the page size.
            count = query.Count();
            clientesComboBox.Clientes = query.Skip(page * tamanhoPagina).Take(tamanhoPagina).ToList();
            clientesComboBox.TotalRegistros = count;

            return clientesComboBox;
        }

        #endregion
    }

}
