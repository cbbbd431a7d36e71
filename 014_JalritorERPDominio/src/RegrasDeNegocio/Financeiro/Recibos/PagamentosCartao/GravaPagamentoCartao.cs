/*
 * Writes card payments to the shared context. It converts each input model with Entidade,
 * validates each resulting row as an insertion and adds the rows. It saves only when
 * persisteEntidade is true, so a caller can batch these rows with its own changes and commit them
 * once. Business-rule exceptions are raised again as new exceptions that carry only the message
 * text.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Recibos.PagamentosCartao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Recibos.PagamentosCartao
{
    public class GravaPagamentoCartao
    {
        /// <summary>
        /// The context is supplied by the caller and is not disposed here, so its unsaved changes
        /// are shared with the caller.
        /// </summary>
        private DataBaseEntities _db { get; set; }

        public GravaPagamentoCartao(DataBaseEntities db)
        {
            _db = db;
        }

        public void Gravar(MV_PagamentoCartao pagamentoCartao, bool persisteEntidade = true)
        {
            try
            {
                TAB_FinanceiroRecibosPagamentosCartao pfc = pagamentoCartao.Entidade();

                // Validation runs before Add, so a rejected payment never enters the change
                // tracker.
                pfc.Validar(Util.TipoDeValidacao.Inclusao, _db);

                _db.TAB_FinanceiroRecibosPagamentosCartao.Add(pfc);

                // With false, the row stays pending in _db until the caller saves.
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException e)
            {
                // The new exception carries only the message. Exceptions of any other type are not
                // caught here and propagate as they are.
                throw new RegraDeNegocioException(e.Message);
            }
        }

        public void Gravar(List<MV_PagamentoCartao> pagamentoCartao, bool persisteEntidade = true)
        {
            try
            {
                List<TAB_FinanceiroRecibosPagamentosCartao> pagamentos = pagamentoCartao.Select(x => x.Entidade()).ToList();

                // ForEach stops at the first row that fails validation, and AddRange is then never
                // reached, so either the whole list is added or none of it. An empty list adds
                // nothing, but SaveChanges still runs when requested.
                pagamentos.ForEach(x => x.Validar(Util.TipoDeValidacao.Inclusao, _db));

                _db.TAB_FinanceiroRecibosPagamentosCartao.AddRange(pagamentos);

                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message);
            }
        }
    }
}
