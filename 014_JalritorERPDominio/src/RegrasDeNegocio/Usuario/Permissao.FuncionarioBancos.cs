/*
 * Works out which employees and bank accounts a user may see or use, based on links made directly
 * to the user or to any group the user belongs to. Where a user code is optional, zero means the
 * logged-in session user. The movement queries are built with LINQ and stay deferred, so callers
 * can keep composing them. The full bank listing is built as raw SQL with optional filters, then
 * reduced in memory to one row per bank.
 */
#region

using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Text;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario
{
    public partial class Permissao
    {
        public bool PermissaoFuncionario(int codFuncionario)
        {
            // The mode and the list of employee codes both come from PermissaoFuncionarios; the
            // argument passed here is true.
            var mv_PermissaoUsuarioFuncionarios = PermissaoFuncionarios(true);

            // Any mode other than the two checked below lets every employee through.
            var permissao = true;

            // In the "enabled" mode an employee passes only if their code is listed. In the
            // "block" mode it is the reverse: a listed employee is refused and everyone else
            // passes.
            if (mv_PermissaoUsuarioFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                permissao = mv_PermissaoUsuarioFuncionarios.QueryFuncionarios.Where(x => x == codFuncionario).Any();
            else if (mv_PermissaoUsuarioFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                permissao = !mv_PermissaoUsuarioFuncionarios.QueryFuncionarios.Where(x => x == codFuncionario).Any();

            return permissao;
        }

        /// <summary>
        ///     Monta a Query de bancos em que o usuario pode realizar movimentação do banco no systema.
        ///     O usuario é diferenciado se ele é de um grupo ou absoluto.
        /// </summary>
        /// <returns></returns>
        public string BancosMovimentacaoFiltro(int codUsuario = 0)
        {
            // Repeated codes are removed first, so bank rows 3, 7, 3 become "3, 7". If the user
            // has no banks, the result is an empty string.
            var query = QueryBancoMovimentacao(codUsuario).Distinct().ToList();
            return string.Join(", ", query);
        }

        public IQueryable<int> QueryBancoMovimentacao(int codUsuario = 0)
        {
            if (codUsuario == 0) codUsuario = _db.SessionUser.Cod;

            // The left join keeps bank links that have no group, and `ug` is then null. A link
            // counts when it is assigned to the user directly, or when its group includes the
            // user. Only links allowed to make movements are kept. The same bank can appear more
            // than once, which is why callers apply Distinct.
            IQueryable<int> query = from u in _db.TAB_UsuariosBancos
                from ug in _db.TAB_UsuariosGruposUsuarios.Where(ug => ug.CodUsuariosGrupos == u.CodUsuariosGrupos).DefaultIfEmpty()
                where (u.CodUsuarios == codUsuario || ug.CodUsuarios == codUsuario) && u.RealizaMovimentacao == true
                select u.CodBancos;

            // Nothing runs yet; the query is sent to the database only when enumerated or composed
            // into another query.
            return query;
        }

        public IQueryable<string> QueryBancoMovimentacaoDescricao(int codUsuario = 0)
        {
            // The code query is nested inside the Contains, so both run as a single database
            // query. Each bank description appears once, even when its code repeats.
            var bancos = QueryBancoMovimentacao(codUsuario);
            return from b in _db.TAB_Bancos
                   where bancos.Contains(b.Cod)
                   select b.Descricao;
        }

        /// <summary>
        /// Codes of the banks linked to the user, directly or through one of the user's groups. Zero
        /// stands for the logged-in user.
        /// </summary>
        public List<int> BancosUsuario(int codUsuario = 0)
        {
            if (codUsuario == 0) codUsuario = _db.SessionUser.Cod;

            // Unlike QueryBancoMovimentacao, this keeps every linked bank whatever its movement or
            // billing flags.
            return (from u in _db.TAB_UsuariosBancos
                    where u.CodUsuarios == codUsuario
                       || _db.TAB_UsuariosGruposUsuarios.Any(ug => ug.CodUsuarios == codUsuario && ug.CodUsuariosGrupos == u.CodUsuariosGrupos)
                    select u.CodBancos).Distinct().ToList();
        }

        public List<MV_Banco> BancosPermissoes(MV_BancosFiltros bancosFiltros)
        {
            var codUsuario = _db.SessionUser.Cod;
            // This number is used further down to leave that bank out of the integration-returns
            // filter.
            var codBancoItauOpenFinance = ConversorHelper.Int(BancoHelper.PegaNumeroBancoEnumerado(BancoHelper.NumeroBanco.BancoItauOpenFinance));

            // Validar empresas para garantir que não seja nulo
            if (bancosFiltros.CodigosEmpresas == null)
                bancosFiltros.CodigosEmpresas = new List<int>();

            // If no companies were passed, the list of companies comes from Empresas().
            if (bancosFiltros.CodigosEmpresas.Count == 0) bancosFiltros.CodigosEmpresas = Empresas();

            // --- Principal: Buscar Bancos e Usuarios relacionados a movimentacao
            var queryData = new StringBuilder();
            queryData.AppendLine("SELECT");
            queryData.AppendLine("    bc.Cod,");
            queryData.AppendLine("    bc.Descricao,");
            queryData.AppendLine("    ISNULL(bc.NumeroBanco, 0) AS NumeroBanco,");
            queryData.AppendLine("    isnull(bc.EmiteBoleto, 0) as EmiteBoleto,");
            queryData.AppendLine("    isnull(bc.ControlarFechamentoCaixa, 0) as ControlarFechamentoCaixa,");
            queryData.AppendLine("    u.EmissaoBoletos,");
            queryData.AppendLine("    u.RealizaMovimentacao,");
            queryData.AppendLine("    isnull(bc.CodEmpresas, 0) as CodEmpresas,");
            queryData.AppendLine("    isnull(bc.IntermediadorPagamentoIDContaBancaria, 0) as IntermediadorPagamentoIDContaBancaria,");
            queryData.AppendLine("    isnull(bc.ConvenioPagamento, '') as ConvenioPagamento,");
            queryData.AppendLine("    isnull(bc.UtilizarPIX, 0) as UtilizarPIX,");
            queryData.AppendLine("    isnull(bc.IntermediadorPagamento, 0) as IntermediadorPagamento,");
            queryData.AppendLine("    bc.TipoComunicacao");
            queryData.AppendLine("FROM TAB_Bancos bc");
            queryData.AppendLine("INNER JOIN TAB_UsuariosBancos u ON bc.Cod = u.CodBancos");
            queryData.AppendLine("LEFT JOIN TAB_UsuariosGruposUsuarios ug ON ug.CodUsuariosGrupos = u.CodUsuariosGrupos");
            queryData.AppendLine("WHERE");
            queryData.AppendLine($"    (u.CodUsuarios = {codUsuario} OR ug.CodUsuarios = {codUsuario})");
            queryData.AppendLine("    AND (");
            // A bank qualifies for the companies in three ways: its own company column is in the
            // list, one of its TAB_BancosEmpresas links is in the list, or it has no company at
            // all. For example, with companies 1,2: a bank with company 3 but a link to 2 passes,
            // a bank with company 3 and no links fails, and a bank with neither passes.
            queryData.AppendLine("        (bc.CodEmpresas IS NOT NULL AND bc.CodEmpresas IN (" + string.Join(",", bancosFiltros.CodigosEmpresas) + "))");
            queryData.AppendLine("        OR EXISTS (");
            queryData.AppendLine("            SELECT 1 FROM TAB_BancosEmpresas bce");
            queryData.AppendLine("            WHERE bce.CodBancos = bc.Cod AND bce.CodEmpresas IN (" + string.Join(",", bancosFiltros.CodigosEmpresas) + ")");
            queryData.AppendLine("        )");
            queryData.AppendLine("        OR (");
            queryData.AppendLine("            ISNULL(bc.CodEmpresas, 0) = 0");
            queryData.AppendLine("            AND NOT EXISTS (");
            queryData.AppendLine("                SELECT 1 FROM TAB_BancosEmpresas bce WHERE bce.CodBancos = bc.Cod");
            queryData.AppendLine("            )");
            queryData.AppendLine("        )");
            queryData.AppendLine("    )");
            // Billing needs both the bank and the user link to allow it. If both flags are set,
            // both conditions apply together.
            if (bancosFiltros.EmiteBoletos) queryData.AppendLine("AND bc.EmiteBoleto = 1 AND u.EmissaoBoletos = 1");

            if (bancosFiltros.RealizaMovimentacao) queryData.AppendLine("AND u.RealizaMovimentacao = 1");

            // When neither flag is asked for, a link still has to grant at least one of the two
            // permissions.
            if (!bancosFiltros.EmiteBoletos && !bancosFiltros.RealizaMovimentacao)
                queryData.AppendLine("AND (u.RealizaMovimentacao = 1 OR u.EmissaoBoletos = 1)");

            if (bancosFiltros.ControlarFechamentoCaixa) queryData.AppendLine("AND bc.ControlarFechamentoCaixa = 1");

            if (bancosFiltros.PossuiIntermediadorPagamentoIDContaBancaria)
                queryData.AppendLine("AND bc.IntermediadorPagamentoIDContaBancaria > 0");

            if (bancosFiltros.PossuiConvenioPagamento) queryData.AppendLine("AND bc.ConvenioPagamento <> ''");

            if (bancosFiltros.UtilizarPIX) queryData.AppendLine("AND bc.UtilizarPIX = 1");

            if (bancosFiltros.TipoDeIntermediadorPagamento != null)
                queryData.AppendLine(
                    $"AND bc.IntermediadorPagamento = {EnumHelper.RetornaIdDoEnumerado(bancosFiltros.TipoDeIntermediadorPagamento.GetValueOrDefault())}");

            // Keeps banks whose intermediary is one of the three listed. It also keeps
            // API-communication banks, except bank number 136 and the number computed above.
            if (bancosFiltros.IntegracoesBancariasRetornos)
            {
                queryData.AppendLine("AND ( ");
                queryData.AppendLine($"        (bc.IntermediadorPagamento = {EnumHelper.RetornaIdDoEnumerado(TipoDeIntermediadorPagamento.PulsarPay)} ");
                queryData.AppendLine($"            OR bc.IntermediadorPagamento = {EnumHelper.RetornaIdDoEnumerado(TipoDeIntermediadorPagamento.ModoBank)} ");
                queryData.AppendLine($"            OR bc.IntermediadorPagamento = {EnumHelper.RetornaIdDoEnumerado(TipoDeIntermediadorPagamento.Finnet)}) ");
                queryData.AppendLine($"        OR (bc.TipoComunicacao = {EnumHelper.RetornaIdDoEnumerado(TipoComunicacao.API)} ");
                queryData.AppendLine("             AND bc.NumeroBanco != 136 ");
                queryData.AppendLine($"            AND bc.NumeroBanco != {codBancoItauOpenFinance}) ");
                queryData.AppendLine("    ) ");
            }

            // The raw SQL result maps by column name onto MV_Banco, so the aliases above must
            // match its property names.
            var query = _db.Database.SqlQuery<MV_Banco>(queryData.ToString()).ToArray();

            // A bank can come back several times, once for a direct link and once per matching
            // group row. Rows are grouped by the bank's own columns. Within each group, the row
            // whose link allows billing comes first, then the one allowing movements. For example,
            // links (billing false, movement true) and (true, false) keep the second one.
            // TipoComunicacao is not in the key, so it is taken from the chosen row.
            var result =
                query
                    .GroupBy(x => new { x.Cod, x.Descricao, x.NumeroBanco, x.EmiteBoleto, x.ControlarFechamentoCaixa, x.CodEmpresas, x.IntermediadorPagamentoIDContaBancaria, x.ConvenioPagamento, x.UtilizarPIX, x.IntermediadorPagamento })
                    .Select(g => g.OrderByDescending(x => x.EmissaoBoletos).ThenByDescending(x => x.RealizaMovimentacao).FirstOrDefault())
                    .OrderBy(x => x.Descricao)
                    .ToList();

            return result.ToList();
        }
    }
}
