/*
 * Handles GET api/TipoEstoqueMobile by turning fifteen numbered stock-type slots of ConfGeral into
 * a list of TipoEstoque objects. Each slot whose description is non-empty yields one entry whose
 * Cod is the slot number. ControlarCliente is read from the matching Cli field and
 * ControlarGradeLote is copied over; empty slots are skipped. The request is validated as a mobile
 * call before the context is created. Failures are reported through ApplicationError and answered
 * with 400 for business-rule exceptions or 500 otherwise.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Web.Http;
using Jalritor.ERP.Dominio.Aplicacao;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.AppPortal;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class TipoEstoqueMobileController : ApiController
    {
        [HttpGet]
        [Route("TipoEstoqueMobile")]
        public IHttpActionResult Get_TipoEstoque()
        {
            // Kept null until after validation, so a validation failure reaches the error report
            // with no context.
            DataBaseEntities _entities = null;
            try
            {
                // Validation comes first, so a rejected request never opens a database context.
                new ValidaRequisicaoApi().Validar(this.Request, TipoAPI.Mobile);

                _entities = new DataBaseEntities();

                // Entries are appended in slot order 1 to 15, so the list is ordered by Cod.
                List<TipoEstoque> lstRetorno = new List<TipoEstoque>();
                TipoEstoque ent = new TipoEstoque();

                // Both null and empty descriptions skip the slot; a description of only spaces
                // still counts as configured.
                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque1))
                {
                    ent = new TipoEstoque();
                    // Cod is the slot position, not a database key: the entry built from
                    // TipoEstoque1 always has Cod 1.
                    ent.Cod = 1;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque1;
                    // Only the exact uppercase string S gives true; s, N, null or empty give
                    // false.
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque1Cli == "S") ? true : false;
                    // Copied without conversion, so its value follows the configuration field.
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque1ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                // Slots are independent: with TipoEstoque1 and TipoEstoque3 set and TipoEstoque2
                // empty, the list holds Cod 1 and Cod 3 and no Cod 2.
                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque2))
                {
                    // A new instance per slot is needed because the list stores references;
                    // reusing one object would make every entry show the last slot's values.
                    ent = new TipoEstoque();
                    ent.Cod = 2;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque2;
                    // As in slot 1, the flag comes from the paired Cli field: TipoEstoque2Cli
                    // equal to S marks slot 2 with ControlarCliente true.
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque2Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque2ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque3))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 3;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque3;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque3Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque3ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque4))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 4;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque4;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque4Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque4ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                // Each remaining block repeats the same steps with its own slot number and fields,
                // so a change to the mapping must be made in all fifteen.
                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque5))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 5;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque5;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque5Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque5ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque6))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 6;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque6;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque6Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque6ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque7))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 7;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque7;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque7Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque7ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque8))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 8;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque8;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque8Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque8ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque9))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 9;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque9;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque9Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque9ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                // Two-digit slots follow the same rule: Cod 10 comes from TipoEstoque10 and its
                // own Cli and ControlarGradeLote fields.
                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque10))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 10;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque10;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque10Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque10ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque11))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 11;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque11;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque11Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque11ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque12))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 12;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque12;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque12Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque12ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque13))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 13;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque13;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque13Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque13ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque14))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 14;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque14;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque14Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque14ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                // Slot 15 is the last one read; nothing after it is considered.
                if (!string.IsNullOrEmpty(_entities.ConfGeral.TipoEstoque15))
                {
                    ent = new TipoEstoque();
                    ent.Cod = 15;
                    ent.Descricao = _entities.ConfGeral.TipoEstoque15;
                    ent.ControlarCliente = (_entities.ConfGeral.TipoEstoque15Cli == "S") ? true : false;
                    ent.ControlarGradeLote = _entities.ConfGeral.TipoEstoque15ControlarGradeLote;
                    lstRetorno.Add(ent);
                }

                // With no configured slot the list is empty, and the response is still 200 with an
                // empty array.
                return Ok(lstRetorno);
            }
            catch (RegraDeNegocioException exception)
            {
                // Reported under Aplicativo.CardapioEscolarAPP, then answered with 400 and a body
                // built from the exception by ErrosAPI.MontaRetorno.
                new ApplicationError().EnviarErroPortal(_entities, exception.Message, exception.StackTrace, Aplicativo.CardapioEscolarAPP);
                return BadRequest(ErrosAPI.MontaRetorno(exception));
            }
            catch (Exception exception)
            {
                // Any other failure, including one while reading ConfGeral, is reported the same
                // way and answered with 500 carrying the exception.
                new ApplicationError().EnviarErroPortal(_entities, exception.Message, exception.StackTrace, Aplicativo.CardapioEscolarAPP);
                return InternalServerError(exception);
            }
        }

    }
}
