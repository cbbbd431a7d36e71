/*
 * Reads the active user's card payment records from the shared DataBaseEntities context. Results
 * come either as a decimal total or as a list of MV_PagamentosConsulta ordered by due date.
 * QueryPagamentosCartao builds a deferred query, and Consultar runs it. Both paths filter on
 * _db.UsuarioAtivo.Cod, so that value must be set before either is called.
 */
using JetBrains.Annotations;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Recibos.PagamentosCartao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Recibos.PagamentosCartao
{
    public class ConsultaPagamentoCartao
    {
        private DataBaseEntities _db { get; set; }

        public ConsultaPagamentoCartao(DataBaseEntities db)
        {
            _db = db;
        }

        public decimal PegaValorTotalPagamentosUsuario()
        {
            // Loads every matching row into memory and then sums in memory; for rows of 50.00 and
            // 25.50 the result is 75.50.
            var pagamentoCartao = _db.TAB_FinanceiroRecibosPagamentosCartao.Where(x => x.CodUsuarios == _db.UsuarioAtivo.Cod).ToList();

            if (!pagamentoCartao.Any()) return 0;

            return pagamentoCartao.Sum(x => x.Valor);

        }

        public List<MV_PagamentosConsulta> Consultar()
        {
            try
            {
                // Nothing reaches the database until ToList on the next line runs the query.
                var query = QueryPagamentosCartao();

                return query.ToList();
            }
            catch (RegraDeNegocioException e)
            {
                // Rewraps the error with only its message, and any other exception type passes
                // through untouched.
                throw new RegraDeNegocioException(e.Message);
            }
        }

        [ItemCanBeNull]
        public IQueryable<MV_PagamentosConsulta> QueryPagamentosCartao()
        {
            // This is a left join: DefaultIfEmpty keeps payments that have no matching brand row,
            // and in that case bnd is null.
            var query = from pag in _db.TAB_FinanceiroRecibosPagamentosCartao
                from bnd in _db.TAB_BandeirasCartao.Where(x => x.Cod == pag.CodBandeirasCartao).DefaultIfEmpty()
                where pag.CodUsuarios == _db.UsuarioAtivo.Cod
                orderby pag.DataVencimento
                select new MV_PagamentosConsulta
                {
                    Cod = pag.Cod,
                    CodBandeirasCartao = pag.CodBandeirasCartao ?? 0,
                    CodClientes = pag.CodClientes,
                    CodEmpresas = pag.CodEmpresas,
                    CodUsuarios = pag.CodUsuarios,
                    Valor = pag.Valor,
                    ParcelaCartao = pag.ParcelaCartao,
                    TotalParcelasCartao = pag.TotalParcelasCartao,
                    ValorTotalParcelamento = pag.ValorTotalParcelamento,
                    Tipo = pag.Tipo,
                    Sequencia = pag.Sequencia ?? 0,
                    DataVencimento = pag.DataVencimento ?? DateTime.MinValue,
                    Bandeira = pag.DescricaoBandeira,
                    DescricaoTipoCartao = pag.DescricaoTipoCartao,
                    IDTransacaoCartao = pag.IDTransacaoCartao,
                    TransacaoTEF = (pag.TransacaoTEF ?? false),
                    TransacaoPOS = (pag.TransacaoPOS ?? false),
                    NSUCartao = pag.NSUCartao,
                    CodigoFinalizacaoTransacaoCartao = pag.CodigoFinalizacaoTransacaoCartao,
                    TEFDataTransacao = pag.TEFDataTransacao,
                    TEFRedeAdquirente = pag.TEFRedeAdquirente,
                    TEFHoraTransacao = pag.TEFHoraTransacao,
                    TEFComprovanteCartaoCliente = pag.TEFComprovanteCartaoCliente,
                    TEFComprovanteCartaoEstabelecimento = pag.TEFComprovanteCartaoEstabelecimento,
                    FormaPix = bnd == null ? false : bnd.FormaPIX,
                    TEFConfirmado = (pag.TEFConfirmado ?? false),
                };

            // Callers may compose further filters before the query executes.
            return query;
        }

    }
}
