using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;
using RCB = Telerik.Web.UI.RadComboBox;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    /// <summary>
    /// The part of the combo box fillers their other files call: the context they read, the bank
    /// list by the user's permissions and the customer list.
    /// </summary>
    public partial class RadComboBox
    {
        public RadComboBox(DataBaseEntities db = null)
        {
            if (db != null) this.db = db; else this.db = new DataBaseEntities();
        }

        /// <summary>
        /// The banks the session user may work with in the given companies (all of the user's
        /// when none), narrowed by the flags as Permissao.BancosPermissoes reads them; each item
        /// shows its bank's logo when mostrarImagemBanco is set.
        /// </summary>
        public void MontaComboBoxBancos(RCB comboBox, bool branco, bool mostraCheckBox, List<int> codigosEmpresas, bool mostrarImagemBanco, bool emiteBoleto, bool realizarMovimentacao,
            bool controlarFechamentoCaixa, bool possuiIntermediadorPagamentoIDContaBancaria, bool possuiConvenioPagamento, bool utilizarPIX,
            TipoDeIntermediadorPagamento? tipoDeIntermediadorPagamento, bool integracoesBancariasRetornos)
        {
            var bancos = new Permissao(db).BancosPermissoes(new MV_BancosFiltros
            {
                CodigosEmpresas = codigosEmpresas,
                EmiteBoletos = emiteBoleto,
                RealizaMovimentacao = realizarMovimentacao,
                ControlarFechamentoCaixa = controlarFechamentoCaixa,
                PossuiIntermediadorPagamentoIDContaBancaria = possuiIntermediadorPagamentoIDContaBancaria,
                PossuiConvenioPagamento = possuiConvenioPagamento,
                UtilizarPIX = utilizarPIX,
                TipoDeIntermediadorPagamento = tipoDeIntermediadorPagamento,
                IntegracoesBancariasRetornos = integracoesBancariasRetornos
            });

            comboBox.Items.Clear();
            RadComboBoxHelper.MontaComboBox(comboBox, bancos, branco, "Cod", "Descricao", mostraCheckBox);

            if (mostrarImagemBanco)
            {
                foreach (var banco in bancos)
                {
                    var item = comboBox.Items.FindItemByValue(banco.Cod.ToString());
                    if (item != null)
                        item.ImageUrl = BancoHelper.RetornaURLImagemBanco(banco.NumeroBanco, banco.Descricao, 1);
                }
            }
        }

        /// <summary>
        /// The customers: through the data web service (searched as the user types) when
        /// webService is set, else the list itself, by name. Inactive customers only with
        /// pesquisaInativos; suppliers left out when the user may not see them, and only suppliers
        /// with somenteFornecedores.
        /// </summary>
        public void MontaComboBoxClientes(RCB comboBox, bool branco, bool mostraCheckBox, bool somenteFornecedores, bool pesquisaInativos, bool webService)
        {
            comboBox.Items.Clear();
            comboBox.Text = string.Empty;

            if (webService)
            {
                RadComboBoxHelper.MontaComboBoxWebService(comboBox, "RetornaClientes", "~/ws_retornaDados.asmx", typeof(TAB_Clientes).Name);
                return;
            }

            var clientes = db.TAB_Clientes.AsQueryable();
            if (!pesquisaInativos)
                clientes = clientes.Where(cli => cli.Ativo == true);
            if (somenteFornecedores)
                clientes = clientes.Where(cli => cli.Fornecedor == true);
            else if (ConversorHelper.Bool(db.UsuarioPermissoes.BloquearAcessoCadastroFornecedores))
                clientes = clientes.Where(cli => cli.Fornecedor != true);

            var lista = clientes.OrderBy(cli => cli.Descricao).Select(cli => new { cli.Cod, cli.Descricao }).ToList();
            RadComboBoxHelper.MontaComboBox(comboBox, lista, branco, "Cod", "Descricao", mostraCheckBox);
        }
    }
}
