/*
 * Lists the logged-in user's payment entries that are not yet tied to a note, filtered by payment
 * type. When TEF is requested, it keeps only entries whose card brand uses TEF, and optionally
 * only those with the given NSU. The whole query is composed first and runs once in ToList.
 */
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.FormasPagamento
{
    public class PesquisaPendentesUsuario
    {
        private readonly DataBaseEntities _db;
        public PesquisaPendentesUsuario(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Retorna as formas de pagamento realizados pelo usuario que ainda não possuem nota
        /// </summary>
        public List<TAB_NotasFormasPagamento> RetornaFormasDePagamentoPendenteUsuario(FormaPagamento FormaPagamento, bool TransacaoTEF = false, string NSUCartao = "")
        {
            // The user comes from the context's session, so the result depends on who is logged
            // in.
            var codUsuarios = _db.SessionUser.Cod;
            int tipoPagameto;
            // The enum is turned into its numeric id to compare against the Tipo column.
            tipoPagameto = EnumHelper.RetornaIdDoEnumerado(FormaPagamento);
            var query = _db.TAB_NotasFormasPagamento.Where(fp => fp.CodUsuarios == codUsuarios 
                && fp.CodNotas == null);
            if (TransacaoTEF)
            {
                // The inner join also drops entries with no matching card brand.
                query = (from forma in query
                         join bandeira in _db.TAB_BandeirasCartao on forma.CodBandeirasCartao equals bandeira.Cod
                         where bandeira.UtilizaTEF == true
                         select forma);
                
                // A blank or whitespace NSU means no NSU filter; the NSU is ignored when
                // TransacaoTEF is false.
                if(!string.IsNullOrWhiteSpace(NSUCartao))
                    query = query.Where(x => x.NSUCartao == NSUCartao);
            }
            query = query.Where(x => x.Tipo == tipoPagameto);
            return query.ToList();
        }
    }
}
