/*
 * Loads one customer, looked up by code, into a Telerik RadComboBox as its only item and selects
 * it. A single deferred query is built against the class's db context. It is narrowed by active
 * status, by the supplier-access permission and by the salesperson visibility rules, and is
 * optionally joined to the city table. It executes once, and the combo is then either cleared
 * through LimparCamposHelper or filled.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.Util.UI;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.UI;
using Telerik.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public partial class RadComboBox
    {
        /// <summary>
        /// If no customer passes every filter, the combo ends up empty rather than showing the
        /// requested code.
        /// </summary>
        public void MostraClienteWebService( Telerik.Web.UI.RadComboBox drlCodClientes , int codClientes , bool mostraSomenteDescricao = true , bool pesquisaInativos = true )
        {
            // Clearing first means a previous selection never survives, even when the lookup finds
            // nothing.
            drlCodClientes.Items.Clear();
            drlCodClientes.Text = string.Empty;

            // Only active customers match unless inactive ones are requested. The query stays
            // deferred until FirstOrDefault, so every filter runs in one database call.
            var item = (
                from cli in db.TAB_Clientes
                where cli.Cod == codClientes &&
                      ( pesquisaInativos || cli.Ativo == true )
                select new MV_ClienteComboBox
                {
                    Cod = cli.Cod,
                    Descricao = cli.Descricao,
                    CPFCNPJ = (cli.TipoPessoa ?? false) ? cli.CNPJ : cli.CPF,
                    Fornecedor = cli.Fornecedor ?? false,
                    CodVendedores = cli.CodVendedores ?? 0 ,
                    CodCidades = cli.CodCidades ?? 0 ,
                    Cidade = "",
                });

            // A user blocked from supplier records cannot load a supplier here, even by its exact
            // code.
            if( ConversorHelper.Bool( db.UsuarioPermissoes.BloquearAcessoCadastroFornecedores ) )
            item = item.Where(x => x.Fornecedor == false);

            if( ConversorHelper.Bool( db.ConfGeral.MostrarSomenteClientesVendedor ) )
            {
                var permissaoFuncionarios = new Permissao( db ).PermissaoFuncionarios(false);
                // With DeFuncionariosHabilitados, a customer is kept when its salesperson or any
                // TAB_ClientesFuncionarios link is in the list. BloquearFuncionarios drops such
                // customers. Any other value applies no filter.
                if( permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados )
                {
                    item = item.Where(x => permissaoFuncionarios.CodFuncionarios.Contains( x.CodVendedores ) || db.TAB_ClientesFuncionarios.Any(fc => (permissaoFuncionarios.CodFuncionarios.Contains(fc.CodFuncionarios ?? 0) && fc.CodClientes == (int?)x.Cod)));
                }
                else if( permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios )
                {
                    item = item.Where( x => !permissaoFuncionarios.CodFuncionarios.Contains( x.CodVendedores ) && !db.TAB_ClientesFuncionarios.Any( fc => ( permissaoFuncionarios.CodFuncionarios.Contains( fc.CodFuncionarios ?? 0 ) && fc.CodClientes == ( int? )x.Cod ) ) );
                }
            }

            if (ConversorHelper.Bool(db.ConfGeral.MostrarCidadeCPFCNPJListaSelecaoClientes))
            {
                // This is an inner join. A customer whose CodCidades matches no TAB_Cidades row,
                // including a null code turned into 0, yields no result.
                item = item.Join(db.TAB_Cidades,
                       q => q.CodCidades,
                       cid => cid.Cod,
                       (q, cid) => new MV_ClienteComboBox
                       {
                           Cod = q.Cod,
                           Descricao = q.Descricao,
                           CPFCNPJ = q.CPFCNPJ,
                           Fornecedor = q.Fornecedor,
                           CodVendedores = q.CodVendedores,
                           CodCidades = q.CodCidades,
                           Cidade = cid.Descricao + "/" + cid.Estado
                       });
            }


            var cliente = item.FirstOrDefault();

            if (cliente == null)
            {
                LimparCamposHelper.Limpar(drlCodClientes);
            }
            else
            {
                // For Cod 15 and Descricao "Loja", the text is "Loja", or "15 - Loja" when
                // mostraSomenteDescricao is false.
                var Item = new RadComboBoxItem() { Value = cliente.Cod.ToString() , Text = ( mostraSomenteDescricao ? cliente.Descricao : $"{cliente.Cod} - {cliente.Descricao}" ) };
                if (ConversorHelper.Bool(db.ConfGeral.MostrarCidadeCPFCNPJListaSelecaoClientes))
                {
                    Item.Text = $"{Item.Text} - {FormatHelper.CPF_CNPJ(cliente.CPFCNPJ)} - {cliente.Cidade}";
                }

                drlCodClientes.Items.Add( Item );
                // This matches the item's Value because the query filtered on Cod equal to
                // codClientes.
                drlCodClientes.SelectedValue = codClientes.ToString();

            }
        }
    }
}
