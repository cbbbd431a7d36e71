/*
 * Lists the active customers that have no row among the movement items already loaded, for the
 * "customers without sales" summary of the movements report. The method reads filtros and
 * listaMovimentacoesItens from the partial class, so both must be filled before it runs, and it
 * writes listaClientesSemVenda. It first shapes one query over customers and cities. It then ANDs
 * each requested filter onto a PredicateBuilder clause and runs everything as a single database
 * query.
 */
using Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Entity;
using System.Data.SqlClient;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using LinqKit;
using Microsoft.Reporting.WebForms;
using static Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Clientes;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    public partial class Movimentacoes
    {
        private void CarregaResumoClientesSemVenda()
        {
            // When the section is not requested the list is set to empty rather than left null, so
            // later code can enumerate it.
            if (!filtros.ResumoClientesSemVenda)
            {
                listaClientesSemVenda = new List<MV_ResumoClientesSemVenda>();
                return;
            }

            // "Without sale" is relative to this loaded list only. A customer whose code appears
            // here, even more than once, is excluded.
            var codClientes = listaMovimentacoesItens.Select(x => x.CodClientes).ToList();

            // The inner join with TAB_Cidades drops customers whose CodCidades has no matching
            // city. Null codes become 0 so they can be compared with the int filter lists.
            // Telefone is null when the customer has no phone row. The auxiliary salesperson is one
            // the customer is linked to besides its own (TAB_ClientesFuncionarios).
            var consulta = _db.TAB_Clientes
                .Join(_db.TAB_Cidades, cli => cli.CodCidades, cid => cid.Cod, (cli, cid) => new { cli, cid })
                .Where(x => x.cli.Ativo == true && x.cli.Cliente == true && !codClientes.Contains(x.cli.Cod))
                .OrderBy(x => x.cli.Descricao)
                .Select(x => new MV_ResumoClientesSemVenda
                {
                    CodClientes = x.cli.Cod,
                    Cliente = x.cli.Descricao,
                    CodCidades = x.cid.Cod,
                    Estado = x.cid.Estado,
                    CodTipologia = x.cli.CodTipologia ?? 0,
                    CodClientesAtividades = x.cli.CodAtividades ?? 0,
                    CodFuncionarios = x.cli.CodVendedores ?? 0,
                    CodFuncionariosAuxiliar = _db.TAB_ClientesFuncionarios.Where(f => f.CodClientes == (int?)x.cli.Cod).Select(f => f.CodFuncionarios).FirstOrDefault() ?? 0,
                    Associado = x.cli.Associado ?? false,
                    Telefone = (_db.TAB_Telefones.Where(t => t.CodCadastro == (int?)x.cli.Cod && t.Tabela == "TAB_Clientes").Select(t => t.Descricao).FirstOrDefault())
                });

            // Starting from True means that with no filter below every row of the query passes.
            var clausula = PredicateBuilder.True<MV_ResumoClientesSemVenda>();

            var permissao = new Permissao(_db);
            if ((filtros.CodFuncionarios == null || filtros.CodFuncionarios.Count == 0) && _db.UsuarioPermissoes.PermiteVisualizarRegistrosFuncionarios != PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios)
            {
                var permissaoFuncionarios = new Permissao(_db).PermissaoFuncionarios(true);
                // Enabled mode keeps customers whose salesperson is in the permitted query, while
                // blocked mode drops them. Any other mode adds no condition. A customer with no
                // salesperson has code 0 and is matched like salesperson 0.
                if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                    clausula = clausula.And(x => permissaoFuncionarios.QueryFuncionarios.Contains(x.CodFuncionarios));
                else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                    clausula = clausula.And(x => !permissaoFuncionarios.QueryFuncionarios.Contains(x.CodFuncionarios));
            }
            
            if (filtros.CodFuncionarios != null && filtros.CodFuncionarios.Count > 0) clausula = clausula.And(x => filtros.CodFuncionarios.Contains(x.CodFuncionarios));
            // Keeps customers whose salesperson's own CodFuncionarios, with null read as 0, is
            // among the chosen managers.
            if (filtros.CodGerentes != null && filtros.CodGerentes.Count > 0)
                clausula = clausula.And(x => _db.TAB_Funcionarios.Where(y => filtros.CodGerentes.Contains(y.CodFuncionarios ?? 0) && x.CodFuncionarios == y.Cod).Any());
            // This checks every salesperson link of the customer. CodFuncionariosAuxiliar in the
            // result still shows only the first one found.
            if (filtros.CodFuncionariosAuxiliar != null && filtros.CodFuncionariosAuxiliar.Count > 0) clausula = clausula.And(x => _db.TAB_ClientesFuncionarios.Any(f => f.CodClientes == (int?)x.CodClientes && filtros.CodFuncionariosAuxiliar.Contains(f.CodFuncionarios ?? 0)));

            if (filtros.ListaEstados.Any())
                clausula = clausula.And(x => filtros.ListaEstados.Contains(x.Estado));

            if (filtros.CodCidades != null && filtros.CodCidades.Count > 0)
                clausula = clausula.And(x => filtros.CodCidades.Contains(x.CodCidades));

            if (filtros.CodTipologia != null && filtros.CodTipologia.Count > 0) clausula = clausula.And(x => filtros.CodTipologia.Contains(x.CodTipologia));
            if (filtros.CodClientesAtividades != null && filtros.CodClientesAtividades.Count > 0) clausula = clausula.And(x => filtros.CodClientesAtividades.Contains(x.CodClientesAtividades));
            // A customer with no Associado value was mapped to false, so filtering for false
            // includes it.
            if (filtros.FiltrarAssociado) clausula = clausula.And(x => x.Associado == filtros.Associado);

            // AsExpandable lets LinqKit expand the composed clause into an expression that Entity
            // Framework can translate to SQL.
            consulta = consulta.AsExpandable().Where(clausula);
            listaClientesSemVenda = consulta.ToList();
        }
    }
}
