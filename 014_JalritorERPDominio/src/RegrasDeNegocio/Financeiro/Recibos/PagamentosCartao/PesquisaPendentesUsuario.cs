/*
 * Answers queries about card payment rows that belong to the user of the context session, read
 * from _db.SessionUser.Cod. Pesquisar returns the rows themselves, optionally limited to brands
 * that use TEF and to one NSU. The two Verifica methods only report whether such rows exist. Each
 * method reads the session user anew, so the answer depends on who is signed in to the context
 * when it is called.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Recibos.PagamentosCartao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Recibos.PagamentosCartao
{
    public class PesquisaPendentesUsuario
    {
        readonly DataBaseEntities _db;
        public PesquisaPendentesUsuario(DataBaseEntities db)
        {
            // With a null argument this class creates and keeps its own context, which then has
            // its own session and change tracker.
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// When TransacaoTEF is false the NSU filter is ignored and every row of the user is
        /// returned. For example, Pesquisar(false, "123") returns the same list as Pesquisar().
        /// </summary>
        public List<TAB_FinanceiroRecibosPagamentosCartao> Pesquisar(Boolean TransacaoTEF = false, String NSUCartao = "")
        {
            int codUsuarios = _db.SessionUser.Cod;
            var sql = _db.TAB_FinanceiroRecibosPagamentosCartao.Where(fp => fp.CodUsuarios == codUsuarios);

            if (TransacaoTEF)
            {
                // This is an inner join, so rows whose brand code matches no TAB_BandeirasCartao
                // row are dropped. The filter looks at the brand's UtilizaTEF, not at the row's
                // own TransacaoTEF flag.
                sql = (from forma in sql
                       join bandeira in _db.TAB_BandeirasCartao on forma.CodBandeirasCartao equals bandeira.Cod
                       where bandeira.UtilizaTEF == true
                       select forma);

                // filtra somente nsu especifico
                if(!string.IsNullOrWhiteSpace(NSUCartao))
                    sql = sql.Where(x => x.NSUCartao == NSUCartao);
            }

            return sql.ToList();
        }

        public Boolean VerificaTransacaoTEFPendente()
        {
            int codUsuarios = _db.SessionUser.Cod;
            // Unlike Pesquisar, this checks the TransacaoTEF flag on the payment row and ignores
            // the brand.
            return _db.TAB_FinanceiroRecibosPagamentosCartao.Any(fp => fp.CodUsuarios == codUsuarios && fp.TransacaoTEF == true);
        }

        // Pendentes TEF e PIX via TEF
        public Boolean VerificaPagamentoPixTef()
        {
            int codUsuarios = _db.SessionUser.Cod;

            // SelectMany with DefaultIfEmpty acts as a left join, so a row with no matching brand
            // stays, with bnd null. Such a row still counts when its own TransacaoTEF is true,
            // while the Pix test needs a brand with FormaPIX set.
            return _db.TAB_FinanceiroRecibosPagamentosCartao
                   .SelectMany(fp => _db.TAB_BandeirasCartao
                                        .Where(bnd => (int?)bnd.Cod == fp.CodBandeirasCartao)
                                        .DefaultIfEmpty(),
                             (fp, bnd) => new { fp, bnd })
                   .Where(@t => @t.fp.CodUsuarios == codUsuarios && (@t.fp.TransacaoTEF == true || (@t.bnd != null && @t.bnd.FormaPIX)))
                   .Select(@t => @t.fp)
                   .Any();
        }
    }
}
