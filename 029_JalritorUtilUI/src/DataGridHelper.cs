using System;
using System.Collections.Generic;
using System.Data;
using System.Web.UI.WebControls;
using System.Web.UI;
using Evvavex.Util;

namespace Jalritor.Util.UI
{
    public class DataGridHelper
    {
        /// <summary>
        /// Describes one column to rebuild in RemoveItemDataGrid: the DataTable column name, the
        /// control ID in each row, and whether it holds a decimal.
        /// </summary>
        public class MV_Colunas
        {
            /// <summary>
            /// Nome da coluna
            /// </summary>
            public string NomeColuna { get; set; }
            /// <summary>
            /// Nome do componente na linha do DataGrid
            /// </summary>
            public string NomeComponente { get; set; }
            /// <summary>
            /// True para tipo da colua sendo valor.
            /// </summary>
            public bool TipoColunaValor { get; set; } = false;
        }
        /// <summary>
        /// Retorna o índice da coluna 
        /// </summary>
        /// <returns></returns>
        public static int RetornaIndiceColuna(DataGrid grid, string headerTextName)
        {
            foreach (DataGridColumn column in grid.Columns)
            {
                // Comparison ignores case, and the first matching header wins; -1 means no column
                // has that header text.
                if (column.HeaderText.ToLower().Equals(headerTextName.ToLower()))
                    return grid.Columns.IndexOf(column);
            }
            return -1;
        }

        /// <summary>
        /// Retorna os valores do campo dos itens marcados no DataGrid.
        /// </summary>
        /// <param name="dataGrid"></param>
        /// <param name="nomeComponenteCheckbox"></param>
        /// <param name="nomeComponenteRetorno"></param>
        /// <returns></returns>
        public static List<int> RetornaItensMarcadosDataGrid(DataGrid dataGrid, string nomeComponenteCheckbox, string nomeComponenteRetorno = "")
        {
            List<int> ItensRetorno = new List<int>();
            Control componenteEncontrado;

            foreach (DataGridItem r in dataGrid.Items)
            {
                // Every row must hold a CheckBox with this ID; a missing one throws on the cast.
                if (((CheckBox)r.FindControl(nomeComponenteCheckbox)).Checked)
                {
                    if (!string.IsNullOrWhiteSpace(nomeComponenteRetorno))
                    {
                        componenteEncontrado = r.FindControl(nomeComponenteRetorno);
                        // Only TextBox, Label and Literal are read; a checked row whose control is
                        // another type adds nothing to the list.
                        switch (componenteEncontrado.GetType().Name)
                        {
                            //Não usa esse formato pra deixar criar novos tipos conforme a necessidade
                            case "TextBox": ItensRetorno.Add(ConversorHelper.Int(((TextBox)componenteEncontrado).Text)); break;
                            case "Label": ItensRetorno.Add(ConversorHelper.Int(((Label)componenteEncontrado).Text)); break;
                            case "Literal": ItensRetorno.Add(ConversorHelper.Int(((Literal)componenteEncontrado).Text)); break;
                        }
                    }
                    else
                    {
                        // Without a value control, the row's ItemIndex is returned instead of a
                        // field value.
                        ItensRetorno.Add(r.ItemIndex);
                    }
                }
            }
            return ItensRetorno;
        }
        /// <summary>
        /// Removeo item selecinado do DataGrid
        /// </summary>
        /// <param name="dataGrid"></param>
        /// <param name="indiceLinha"></param>
        /// <param name="colunas"></param>
        public static void RemoveItemDataGrid(DataGrid dataGrid, int indiceLinha, List<MV_Colunas> colunas)
        {
            // The grid is rebuilt from its rendered controls, so only values held in Label or
            // Literal controls survive; other control types leave the cell empty.
            Control componenteEncontrado = new Control();
            DataTable dtDados = new DataTable();
            // A column marked as a value is typed decimal, so its label text must parse as a
            // decimal or adding the row fails.
            colunas.ForEach(x => dtDados.Columns.Add(x.NomeColuna, x.TipoColunaValor ? typeof(decimal) : typeof(string)));
            //Componentes que compões os itens do DataGrid            
            foreach (DataGridItem r in dataGrid.Items)
            {
                // Every row except the one at indiceLinha is copied; after rebinding, rows after
                // it shift up by one index.
                if (!(r.ItemIndex == indiceLinha))
                {
                    //Criando item para inserir na tabela
                    DataRow drDados = dtDados.NewRow();
                    foreach (MV_Colunas itemColuna in colunas)
                    {
                        componenteEncontrado = r.FindControl(itemColuna.NomeComponente);
                        switch (componenteEncontrado.GetType().Name)
                        {
                            case "Label": drDados[itemColuna.NomeColuna] = ((Label)componenteEncontrado).Text; break;
                            case "Literal": drDados[itemColuna.NomeColuna] = ((Literal)componenteEncontrado).Text; break;
                        }
                    }
                    dtDados.Rows.Add(drDados);
                }
            }
            dataGrid.DataSource = dtDados;
            dataGrid.DataBind();
        }
    }
}
