/*
 * Reads cargo insurance rows together with the descriptions of their responsible and insurer
 * clients, and returns them as MV_SeguroCarga view models. Rows are filtered either by a given
 * MDFe code or, when none is given, by the current session user.
 */
using System.Collections.Generic;
using System.Linq;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.MDFe.SeguroCarga.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MDFe.SeguroCarga
{
    public class ConsultarSeguroCarga
    {
        private DataBaseEntities _db;

        public ConsultarSeguroCarga(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public List<MV_SeguroCarga> CarregarDados(int codMDFe = 0)
        {
            // The two from clauses with DefaultIfEmpty act as left joins, so a row with no
            // matching responsible or insurer client is still returned, with a null description.
            var query = from item in _db.TAB_MDFeSeguroCarga
                        from cli in _db.TAB_Clientes.Where(x => x.Cod == item.CodClientesResponsavelSeguro).DefaultIfEmpty()
                        from clis in _db.TAB_Clientes.Where(x => x.Cod == item.CodClientesSeguradora).DefaultIfEmpty()
                        select new MV_SeguroCarga()
                        {
                            Cod = item.Cod,
                            CodUsuarios = item.CodUsuarios,
                            CodMDFe = item.CodMDFe,
                            ResponsavelSeguro = item.ResponsavelSeguro,
                            DescricaoReponsavelSeguro = cli.Descricao,
                            DescricaoClientesSeguradora = clis.Descricao,
                            CodClientesResponsavelSeguro = item.CodClientesResponsavelSeguro,
                            CodClientesSeguradora = item.CodClientesSeguradora,
                            NumeroApoliceSeguro = item.NumeroApoliceSeguro,
                            NumeroAverbacaoSeguro = item.NumeroAverbacaoSeguro
                        };

            // Starting from an always-true predicate lets exactly one condition be And-ed on
            // below.
            var where = LinqKit.PredicateBuilder.True<MV_SeguroCarga>();

            // A codMDFe of 0 (the default) or below selects the session user's rows instead of one
            // MDFe's rows.
            if (codMDFe > 0)
                where = where.And(x => x.CodMDFe == codMDFe);
            else
                where = where.And(x => x.CodUsuarios == _db.SessionUser.Cod);

            // AsExpandable lets LinqKit expand the composed predicate so the query provider can
            // translate it; nothing runs until ToList.
            return query.AsExpandable().Where(where).ToList();
        }
    }
}
