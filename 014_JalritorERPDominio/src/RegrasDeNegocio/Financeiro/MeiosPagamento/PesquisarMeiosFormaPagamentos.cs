/*
 * Lists a user's link rows that have no payment method yet, which are the rows
 * GravarMeioFormasPagamentos stores with a null CodMeiosPagamentos. Returns an empty list when no
 * row matches.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento.Entidades;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento
{
    public class PesquisarMeiosFormaPagamentos
    {
        private DataBaseEntities _db;

        public PesquisarMeiosFormaPagamentos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public List<MV_MeiosPagamentosFormas> RetornaItensPendentes(int codUsuario)
        {
            List<MV_MeiosPagamentosFormas> ListaMVMeiosPagamentosFormas = new List<MV_MeiosPagamentosFormas>();

            // Only Cod, CodFormasPagamentos and CodMeiosPagamentos are projected, so CodUsuarios
            // and Descricao keep their defaults in the result.
            ListaMVMeiosPagamentosFormas =
            _db.TAB_MeiosPagamentosFormas.Where(f => f.CodUsuarios == codUsuario && f.CodMeiosPagamentos == null).Select(f => new MV_MeiosPagamentosFormas
            {
                Cod = f.Cod,
                CodFormasPagamentos = f.CodFormasPagamentos,
                CodMeiosPagamentos = f.CodMeiosPagamentos,
            }).ToList();

            return ListaMVMeiosPagamentosFormas;
        }
    }
}
