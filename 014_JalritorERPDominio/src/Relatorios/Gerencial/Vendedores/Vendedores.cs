/*
 * Loads salesperson report data in one pass: RetornaDadosTela passes the caller's filters to
 * CarregarDados. CarregarDados fills in missing companies from the user's permissions and records
 * blocked operation natures and employee permissions. It then runs the generation steps in a fixed
 * order, ending with the totals step. The steps share state through the instance's private fields
 * and use the single database context held by the instance.
 */
using System.Collections.Generic;
using System.Linq;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Transactions;
using Telerik.Web.UI;
using Jalritor.ERP.Dominio.Repositorio;
using System.Web.UI;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Relatorios.Filtros;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendedores
{
    public partial class Vendedores
    {
        private UpdatePanel upp;
        private FiltrosVendedores filtros;

        private List<MV_ConsultaVendedores> consultaVendedores;
        private List<Filtro> listFiltro;
        private List<int> filtrosNaturezasBloqueadas;
        private MV_PermissaoUsuarioFuncionarios PermissaoFuncionarios;

        private List<byte?> tiposDespesa;

        private List<MV_VNotas> dadosVNotas;
        private List<MV_PrazoMedio> dadosPrazoMedio;
        private List<MV_Notas> dadosNotas;
        private List<MV_Titulos> dadosTitulos;
        private List<MV_Despesas> dadosDespesasBancosCaixa;
        private List<MV_Despesas> dadosDespesasTitulos;
        private List<MV_Clientes> dadosClientes;
        private List<MV_Funcionarios> dadosFuncionarios;

        private DataBaseEntities db = null;

        /// <summary>
        /// Uses the supplied context when one is passed; otherwise creates a new one that this
        /// instance keeps.
        /// </summary>
        public Vendedores(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            this.upp = upp;
        }
        /// <summary>
        /// Each call reloads everything and returns whatever consultaVendedores holds once loading
        /// ends.
        /// </summary>
        public List<MV_ConsultaVendedores> RetornaDadosTela(FiltrosVendedores filtrosVendedores)
        {
            CarregarDados(filtrosVendedores);
            return consultaVendedores;
        }

        private void CarregarDados(FiltrosVendedores filtrosVendedores)
        {
            // Buscar todos os filtros.
            Permissao permissoes = new Permissao(db);
            // filtros refers to the caller's own object, so companies filled in below are also
            // seen by the caller; a null argument fails at the Count check.
            filtros = filtrosVendedores;
            if(filtros.CodEmpresas.Count == 0)
            {
                // An empty company list is replaced by the companies and descriptions the
                // permissions return for 0.
                filtros.CodEmpresas = permissoes.Empresas(0);
                filtros.Empresas = permissoes.EmpresasDescricao(0);
            }

            filtrosNaturezasBloqueadas = permissoes.QueryNaturezaOperacaoBloqueadas(false, 0).ToList();
            PermissaoFuncionarios = permissoes.PermissaoFuncionarios(false);
            tiposDespesa = new List<byte?>() { 0, 1, 5, 6, 7 };

            //Gerar os dados que serão utilizados.
            GerarDadosVNotas();
            GerarDadosPrazoMedio();
            GerarDadosTitulos();
            GerarDadosNotas();
            GerarDespesasBancosCaixa();
            GerarDespesasTitulos();
            GerarDadosClientes();
            GerarDadosFuncionarios();

            // GEREI OS DADOS, COMEÇAR A TRATÁ-LOS E INSERIR NA CONSULTA VENDEDOR.

            GerarDadosTotalizadores();

        }

    }
}
