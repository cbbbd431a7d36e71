/*
 * Reads the grouping rows of goal repositories from the database context. CarregarDados loads one
 * repository's groupings into view models and then labels each one through
 * RetornaDescricaoTipoAgrupamento, which picks the enum that matches the data source. Two further
 * queries return one grouping key for a repository and type, and report whether any grouping in
 * the table uses a date-based type.
 */
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.RepositorioMetasAgrupamentos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.RepositorioMetasAgrupamentos
{
    public class ConsultarRepositorioMetasAgrupamentos
    {
        private DataBaseEntities _db;

        public ConsultarRepositorioMetasAgrupamentos(DataBaseEntities db = null)
        {
            if (db != null) _db = db; else _db = new DataBaseEntities();
        }

        /// <summary>
        /// The inner join keeps only groupings whose parent repository row exists. The filter
        /// itself is on the grouping's foreign key.
        /// </summary>
        public List<MV_RepositorioMetasAgrupamentos> CarregarDados(int codIndicadoresNewRepositorioMetas)
        {
           var result =  (from metasAgrupamentos in _db.TAB_IndicadoresNewRepositorioMetasAgrupamentos
                        join repositorioMetas in _db.TAB_IndicadoresNewRepositorioMetas
                            on metasAgrupamentos.CodIndicadoresNewRepositorioMetas equals repositorioMetas.Cod
                        where metasAgrupamentos.CodIndicadoresNewRepositorioMetas == codIndicadoresNewRepositorioMetas
                        select new MV_RepositorioMetasAgrupamentos
                        {
                            Cod = metasAgrupamentos.Cod,
                            TipoAgrupamento = metasAgrupamentos.TipoAgrupamento,
                            FonteDados = metasAgrupamentos.FonteDados
                        }).ToList();

            // The label is computed after ToList, in memory, because the enum helper call cannot
            // be translated into the SQL query by LINQ to Entities.
            result.ForEach(x => x.Descricao = RetornaDescricaoTipoAgrupamento(x.FonteDados, x.TipoAgrupamento));

            // ToList returns a new list holding the same objects.
            return result.ToList();
        }

        /// <summary>
        /// The same integer means different things depending on the source. For example,
        /// PedidosValor with type 3 reads 3 as AgrupamentoIndicadorPedidos, while NotasValor reads
        /// it as AgrupamentoIndicadorNotas. Any source not named here falls through to
        /// AgrupamentoIndicadorFinanceiro.
        /// </summary>
        public string RetornaDescricaoTipoAgrupamento(FonteDados fonteDados, int tipoAgrupamento)
        {
            if (fonteDados == FonteDados.NotasQuantidade || fonteDados == FonteDados.NotasValor)
                return EnumHelper.RetornaDescricaoDoEnumerado(EnumHelper.RetornaEnum<AgrupamentoIndicadorNotas>(tipoAgrupamento), true);
            else if (fonteDados == FonteDados.PedidosQuantidade || fonteDados == FonteDados.PedidosValor)
                return EnumHelper.RetornaDescricaoDoEnumerado(EnumHelper.RetornaEnum<AgrupamentoIndicadorPedidos>(tipoAgrupamento), true);
            else if (fonteDados == FonteDados.FinanceiroDRE)
                return EnumHelper.RetornaDescricaoDoEnumerado(EnumHelper.RetornaEnum<AgrupamentoIndicadorFinanceiroDre>(tipoAgrupamento), true);
            else return EnumHelper.RetornaDescricaoDoEnumerado(EnumHelper.RetornaEnum<AgrupamentoIndicadorFinanceiro>(tipoAgrupamento), true);

        }

        /// <summary>
        /// Returns 0 when no grouping matches. When several rows match, it returns whichever one
        /// the database yields first, since no order is applied.
        /// </summary>
        public int RetornaCodigoAgrupamentoPorRepositorio(int tipoAgrupamento, int codIndicadoresNewRepositorioMetas)
        {
            var agrupamentos = _db.TAB_IndicadoresNewRepositorioMetasAgrupamentos.Where(metasAgrupamentos => metasAgrupamentos.TipoAgrupamento == tipoAgrupamento
            && metasAgrupamentos.CodIndicadoresNewRepositorioMetas == codIndicadoresNewRepositorioMetas).Select(metasAgrupamentos => metasAgrupamentos.Cod);
            return agrupamentos.FirstOrDefault();
        }

        /// <summary>
        /// Looks across the whole table, not one repository. It matches on the integer type alone,
        /// whatever the row's FonteDados.
        /// </summary>
        public bool VerificaRepositorioMetasAgrupamentosData()
        {
            var codAgrupamentosTipoData = RetornaCodAgrupamentosTipoData();            
            // The local id list becomes an IN clause in the generated SQL.
            var result = _db.TAB_IndicadoresNewRepositorioMetasAgrupamentos.Where(repMA =>
                codAgrupamentosTipoData.Contains(repMA.TipoAgrupamento)).Select(repMA => repMA.Cod).Count() > 0;
            return result;
        }

        /// <summary>
        /// The date types are the emission year, semester, quarter, month, week and day, all taken
        /// from AgrupamentoIndicadorNotas.
        /// </summary>
        private List<int> RetornaCodAgrupamentosTipoData()
        {
            return new List<int>
            {
                   EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.DataEmissaoAno)
                   , EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.DataEmissaoSemestre)
                   , EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.DataEmissaoTrimestre)
                   , EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.DataEmissaoMes)
                   , EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.DataEmissaoSemana)
                   , EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.DataEmissaoDia)
            };

        }
    }
}
