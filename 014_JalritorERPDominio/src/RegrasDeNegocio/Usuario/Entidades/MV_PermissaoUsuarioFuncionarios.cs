using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades
{
    /// <summary>
    /// Which employees' records the user may see: PermiteVisualizarRegistros says whether the
    /// employees held here are the only ones shown (DeFuncionariosHabilitados) or the ones hidden
    /// (BloquearFuncionarios). Built for a query, the employees stay a deferred query of codes
    /// (QueryFuncionarios); otherwise they are loaded as codes and names.
    /// </summary>
    public class MV_PermissaoUsuarioFuncionarios
    {
        public MV_PermissaoUsuarioFuncionarios(bool usoPorQuery, PermiteVisualizarRegistrosFuncionarios permiteVisualizarRegistros)
        {
            UsoPorQuery = usoPorQuery;
            PermiteVisualizarRegistros = permiteVisualizarRegistros;
            CodFuncionarios = new List<int>();
            DescricaoFuncionarios = new List<string>();
        }

        public bool UsoPorQuery { get; private set; }
        public PermiteVisualizarRegistrosFuncionarios PermiteVisualizarRegistros { get; private set; }
        public IQueryable<int> QueryFuncionarios { get; private set; }
        public List<int> CodFuncionarios { get; private set; }
        public List<string> DescricaoFuncionarios { get; private set; }

        public void AdicionaFuncionariosQuery(IQueryable<int> codFuncionarios)
        {
            QueryFuncionarios = QueryFuncionarios == null ? codFuncionarios : QueryFuncionarios.Union(codFuncionarios);
        }

        public void AdicionaFuncionarios(List<MV_Funcionario> funcionarios)
        {
            foreach (MV_Funcionario funcionario in funcionarios)
            {
                CodFuncionarios.Add(funcionario.Cod);
                DescricaoFuncionarios.Add(funcionario.Descricao);
            }
        }
    }
}
