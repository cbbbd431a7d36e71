/*
 * Builds the active-customer list per salesperson for the sellers report and stores it in
 * dadosClientes. Each customer is paired with its own CodVendedores and also with every employee
 * linked through TAB_ClientesFuncionarios, with nulls turned into 0 or false. The rows are then
 * narrowed by person type, the user's employee-visibility permission and any selected managers.
 * LinqKit combines the filters into one predicate, and nothing runs until ToList.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendedores
{
    #region Namespaces
    using System;
    using System.Linq;
    using System.Linq.Expressions;
    using LinqKit;
    using Repositorio.ModelERP;
    using RegrasDeNegocio.Usuario.Entidades;
    using Repositorio ;
    #endregion

    public partial class Vendedores
    {

        private void GerarDadosClientes()
        {
            // Concat keeps duplicates, so a customer whose main salesperson is also linked in
            // TAB_ClientesFuncionarios yields the same pair twice until the final Distinct.
            var Todos = db.TAB_Clientes.Select(cli => new { CodCliente = cli.Cod, CodVendedores = cli.CodVendedores ?? 0, TipoPessoa = cli.TipoPessoa ?? false, Ativo = cli.Ativo ?? false, Cliente = cli.Cliente ?? false }).
                Concat(db.TAB_Clientes.Join(db.TAB_ClientesFuncionarios,
                    cli => cli.Cod,
                    cliFun => cliFun.CodClientes,
                    (cli, cliFun) => new { CodCliente = cli.Cod, CodVendedores = cliFun.CodFuncionarios ?? 0, TipoPessoa = cli.TipoPessoa ?? false, Ativo = cli.Ativo ?? false, Cliente = cli.Cliente ?? false }));

            var clientes = Todos.Where(q => q.Ativo == true && q.Cliente == true).
                Select(q => new MV_Clientes
                {
                    Cod = q.CodCliente,
                    CodVendedores = q.CodVendedores,
                    TipoPessoa = q.TipoPessoa
                });


            Expression<Func<MV_Clientes, bool>> predicate = PredicateBuilder.True<MV_Clientes>();
            if (filtros.TipoPessoa != TipoPessoa.Ambos)
            {
                // Fisica maps to TipoPessoa false and any other non-Ambos value maps to true.
                if (filtros.TipoPessoa == TipoPessoa.Fisica)
                    predicate = predicate.And(x => x.TipoPessoa == false);
                else
                    predicate = predicate.And(x => x.TipoPessoa == true);
            }

            if (PermissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
            {
                // For any other permission value no employee restriction is added.
                predicate = predicate.And(x => PermissaoFuncionarios.CodFuncionarios.Contains(x.CodVendedores ?? 0));
            }
            else if (PermissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
            {
                predicate = predicate.And(x => !PermissaoFuncionarios.CodFuncionarios.Contains(x.CodVendedores ?? 0));
            }

            if (filtros.CodGerentes.Count > 0)
            {
                // Keeps a row only when its salesperson is an employee whose CodFuncionarios is
                // one of the chosen managers.
                predicate = predicate.And(x => db.TAB_Funcionarios.Any(y => filtros.CodGerentes.Contains(y.CodFuncionarios ?? 0) && x.CodVendedores == y.Cod));
            }


            // AsExpandable lets LinqKit inline the combined predicate so the query provider can
            // translate it.
            clientes = clientes.AsExpandable().Where(predicate);


            // Distinct removes the repeated customer and salesperson pairs that the Concat
            // produced.
            dadosClientes = clientes.Distinct().ToList();
        }


    }

}
