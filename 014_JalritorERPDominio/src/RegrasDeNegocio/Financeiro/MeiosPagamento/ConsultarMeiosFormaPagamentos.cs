/*
 * Reads the rows that link payment methods to payment forms and returns them as view models. The
 * list can be narrowed to one payment method or, if no payment method is given, to one user. Each
 * item's Descricao is then filled from the FormaPagamento enum description. The context is either
 * passed in or created here.
 */
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento.Entidades;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento
{
    public class ConsultarMeiosFormaPagamentos
    {
        private DataBaseEntities _db;

        public ConsultarMeiosFormaPagamentos(DataBaseEntities _db = null)
        {
            if (_db == null)
                this._db = new DataBaseEntities();
            else
                this._db = _db;
        }

        public List<MV_MeiosPagamentosFormas> Consultar(int codMeiosPagamentos = 0, int codUsuarios = 0)
        {

            var query = _db.TAB_MeiosPagamentosFormas.Select(mfp => new MV_MeiosPagamentosFormas()
            {
                Cod = mfp.Cod,
                CodFormasPagamentos = mfp.CodFormasPagamentos,
                CodMeiosPagamentos = mfp.CodMeiosPagamentos,
                CodUsuarios = mfp.CodUsuarios
            });

            // The filters exclude each other: a positive codMeiosPagamentos makes codUsuarios be
            // ignored. When both are zero or negative, every row is returned.
            if(codMeiosPagamentos > 0)
            {
                query = query.Where(x => x.CodMeiosPagamentos == codMeiosPagamentos);
            }
            else if(codUsuarios > 0)
            {
                query = query.Where(x => x.CodUsuarios == codUsuarios);
            }

            List<MV_MeiosPagamentosFormas> meiosPagamentosFormas = query.ToList();

            // Descricao is set after ToList, so the enum helper runs in memory on the loaded items
            // and not in the database query.
            meiosPagamentosFormas
                .ForEach(x =>
                    x.Descricao =
                        EnumHelper.RetornaDescricaoDoEnumerado(
                            EnumHelper.RetornaEnum<FormaPagamento>(x.CodFormasPagamentos), true));

            return meiosPagamentosFormas;
        }
    }
}
