/*
 * Lists sellers with their share of net sales. It asks Vendas for the sales SQL, with a flag that
 * turns seller-employee filtering on or off. It runs that SQL, works out each row's percentage of
 * the total net value and maps the rows to panel entries.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Vendedores
{
    public class Vendedores
    {
        private DataBaseEntities _db = null;
        public Vendedores(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public List<MV_DadosPainel> CarregaDados(MV_FiltrosConsultas filtros, bool filtrarVendedorFuncionario = true)
        {
            string sql = string.Empty;
            var ret = new List<MV_DadosPainel>();

            sql = new Vendas(_db).RetornaSQLVenda(filtros, new MV_FiltrosEspecificos()
            {
                FiltrarVendedorFuncionario = filtrarVendedorFuncionario
            });
            var lstConsulta = _db.Database.SqlQuery<ModelView.MV_ConsultaDados>(sql).ToList();

            // The total also includes rows whose Cod is 0 or less. Those rows get no percentage
            // here and keep the Perc read from the query.
            decimal total = lstConsulta.Sum(x => x.ValorLiquido);
            foreach (var item in lstConsulta)
            {
                if (item.Cod > 0)
                {
                    // Descriptions longer than 30 characters are cut to 30, only for rows with a
                    // positive Cod.
                    if (item.Descricao.Length > 30)
                        item.Descricao = item.Descricao.Substring(0, 30);

                    // e.g. 250 out of a 1000 total gives 25.0; a zero or negative total gives 0.
                    if (total > 0)
                        item.Perc = (((item.ValorLiquido / total) * 100).Round(1));
                    else
                        item.Perc = 0;
                }
            }

            // Only code, text and percentage reach the panel entries; Valor and ValorDevolucao are
            // dropped.
            ret = lstConsulta.Select(it => new MV_DadosPainel()
            {
                Cod = it.Cod.ToString(),
                Descricao = it.Descricao,
                DescricaoToolTip = it.DescricaoToolTip,
                Perc = it.Perc,
            }).ToList();

            return ret;
        }
    }
}
