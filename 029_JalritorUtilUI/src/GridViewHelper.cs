using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI.WebControls;
using Jalritor.Util.UI.Controls;
using System.Data;
using System.Web.UI;
using System.Net.Mail;
using System.Net.Http;
using Evvavex.Util;
using GridView = Jalritor.Util.UI.Controls.GridView;

namespace Jalritor.Util.UI
{
    public class GridViewHelper
    {
        ///<summary>
        /// Método que define se a coluna será visivel ou não em algumas circunstâncias
        ///</summary>
        ///<param name="gv"></param>
        ///<param name="indiceColuna"></param>
        ///<param name="visibilidade"></param>
        public static void DefineVisibilidadeColuna(ref GridView gv, int indiceColuna, VisibilidadeGridView visibilidade)
        {
            //Dados da coluna selecionada
            var colunas = gv.Columns;
            // indiceColuna must be a valid column index, or this throws.
            DataControlField colunaSelecionada = colunas[indiceColuna];    

            // Classes are appended, not replaced, so calling this twice on the same column repeats
            // the class names.
            switch (visibilidade)
            {
                case VisibilidadeGridView.NuncaVisivel:
                    colunaSelecionada.HeaderStyle.CssClass += " d-none";
                    colunaSelecionada.ItemStyle.CssClass += " d-none";
                    // Only NuncaVisivel also hides the footer; the size-based cases leave the
                    // footer visible.
                    colunaSelecionada.FooterStyle.CssClass += " d-none";
                    break;
                case VisibilidadeGridView.SomenteEmXs:
                    colunaSelecionada.HeaderStyle.CssClass += " hide-xs";
                    colunaSelecionada.ItemStyle.CssClass += " hide-xs";
                    break;
                case VisibilidadeGridView.SomenteEmSm:
                    colunaSelecionada.HeaderStyle.CssClass += " hide-sm";
                    colunaSelecionada.ItemStyle.CssClass += " hide-sm";
                    break;
                case VisibilidadeGridView.SomenteEmMd:
                    colunaSelecionada.HeaderStyle.CssClass += " hide-xs hide-sm";
                    colunaSelecionada.ItemStyle.CssClass += " hide-xs hide-sm";
                    break;
                case VisibilidadeGridView.SomenteEmLg:
                    colunaSelecionada.HeaderStyle.CssClass += " hide-xs hide-sm hide-md hide-lg hide-xlg";
                    colunaSelecionada.ItemStyle.CssClass += " hide-xs hide-sm hide-md hide-lg hide-xlg";
                    break;
                case VisibilidadeGridView.SempreVisivelEmCelulas:
                    // This case marks only the header, not the cells.
                    colunaSelecionada.HeaderStyle.CssClass += " html-col";
                    break;
            }
        }
        /// <summary>
        /// Monta dataGridView
        /// </summary>
        /// <param name="gvw"></param>
        /// <param name="data"></param>
        /// <param name="page"></param>
        /// <param name="pageSize"></param>
        /// <param name="totalRecords"></param>
        public static
            void
            MontaGridView<TSource>(GridView gvw, List<TSource> data, int page, int pageSize, int totalRecords)
        {
            // A null list is treated as empty and goes to the empty-grid path.
            int count = data == null ? 0 : data.Count;

            //Verifica se retornou dados            
            if (count > 0)
            {
                //Caso não tenha total de linhas, irá contar qtd retornada para montar o grid
                if (totalRecords == 0)
                    totalRecords = count;
                //Caso não tenha paginação, usar o total de linhas
                if (pageSize == 0)
                    pageSize = totalRecords;

                // Paging values are set before DataBind because binding reads them to pick the
                // rows and the pager.
                gvw.PageIndex = page;
                gvw.DataSource = data;
                gvw.PageSize = pageSize;
                gvw.VirtualItemCount = totalRecords;
                gvw.DataBind();
                gvw.Visible = true;                
            }
            else
            {
                MontaGridViewSemDados(gvw);
            }
        }
        /// <summary>
        /// Monta dataGridView
        /// </summary>
        /// <param name="gvw"></param>
        /// <param name="data"></param>
        /// <param name="page"></param>
        /// <param name="pageSize"></param>
        /// <param name="totalRecords"></param>
        public static void MontaGridView<TSource>(GridView gvw, List<object> data, int page, int pageSize, int totalRecords)
        {
            int count = data == null ? 0 : data.Count;

            //Verifica se retornou dados            
            if (count > 0)
            {
                //Caso não tenha total de linhas, irá contar qtd retornada para montar o grid
                if (totalRecords == 0)
                    totalRecords = count;
                //Caso não tenha paginação, usar o total de linhas
                if (pageSize == 0)
                    pageSize = totalRecords;
                gvw.PageIndex = page;
                gvw.DataSource = data;
                gvw.PageSize = pageSize;
                gvw.VirtualItemCount = totalRecords;
                gvw.DataBind();
                gvw.Visible = true;
            }
            else
            {
                MontaGridViewSemDados(gvw);
            }
        }
        


        /// <summary>
        /// Monta dataGridView
        /// </summary>
        /// <param name="gvw"></param>
        /// <param name="dt"></param>
        /// <param name="page"></param>
        /// <param name="pageSize"></param>
        /// <param name="totalRecords"></param>
        public static void MontaGridView(GridView gvw, DataTable dt, int page, int pageSize, int totalRecords)
        {
            int count = dt == null ? 0 : dt.Rows.Count;

            //Verifica se retornou dados            
            if (count > 0)
            {
                //Caso não tenha total de linhas, irá contar qtd retornada para montar o grid
                if (totalRecords == 0)
                    totalRecords = count;
                //Caso não tenha paginação, usar o total de linhas
                if (pageSize == 0)
                    pageSize = totalRecords;
                gvw.PageIndex = page;
                gvw.DataSource = dt;
                gvw.PageSize = pageSize;
                gvw.VirtualItemCount = totalRecords;
                gvw.DataBind();
                gvw.Visible = true;
            }
            else
            {
                MontaGridViewSemDados(gvw);
            }
        }
        /// <summary>
        /// Monta Grid vazio
        /// </summary>
        /// <param name="gvw"></param>
        private static void MontaGridViewSemDados(GridView gvw)
        {
            //Quando Grid está configurado para exibir cabeçalho quando sem dados, ele não mostra quando usando VirtualCount
            if (gvw.ShowHeaderWhenEmpty)
            {
                gvw.DataSource = new List<object>();
                if (string.IsNullOrWhiteSpace(gvw.EmptyDataText))
                    gvw.EmptyDataText = " ";
                gvw.DataBind();
                gvw.Visible = true;
                //Sempre mostrará o cabeçalho depois de montar ele vazio
                gvw.ShowHeaderWhenEmpty = true;
            }
            else
            {
                // Without ShowHeaderWhenEmpty the grid is unbound and hidden entirely.
                gvw.DataSource = null;
                gvw.DataBind();
                gvw.Visible = false;
            }
        }
        /// <summary>
        /// adiciona item na dataGridView
        /// </summary>
        /// <param name="gvw"></param>
        /// <param name="itens"></param>
        public static void AdicionaItemGridView(ref GridView gvw, Dictionary<int, string> itens, bool mostrarCodigo = true)
        {
            foreach (KeyValuePair<int, string> item in itens)
            {
                AdicionaItemGridView(ref gvw, item.Key, item.Value, mostrarCodigo);
            }
        }
        /// <summary>
        /// adiciona item na dataGridView
        /// </summary>
        /// <param name="gvw"></param>
        /// <param name="cod"></param>
        /// <param name="descricao"></param>
        public static void AdicionaItemGridView(ref GridView gvw, int cod, string descricao, bool mostrarCodigo = true)
        {
            AdicionaItemGridView(ref gvw, cod.ToString(), descricao, mostrarCodigo);
        }
        /// <summary>
        /// adiciona item na dataGridView
        /// </summary>
        /// <param name="gvw"></param>
        /// <param name="cod"></param>
        /// <param name="descricao"></param>
        public static void AdicionaItemGridView(ref GridView gvw, string cod, string descricao, bool mostrarCodigo = true)
        {            
            // Nothing happens when either the code or the description is null or empty.
            if (!string.IsNullOrEmpty(cod) && !string.IsNullOrEmpty(descricao))
            {
                //Recupera os itens do grid
                Dictionary<string, string> m_ItensGridView = new Dictionary<string, string>();
                //Cria variável para verificar se item a ser inserido já existe
                bool temCodigoInserido = false;
                // The current list is rebuilt from the rendered cells: cell 0 holds the code and
                // cell 1 the description.
                foreach (GridViewRow r in gvw.Rows)
                {
                    // Rows with the same decoded code make Add throw, so codes in the grid must
                    // stay unique.
                    m_ItensGridView.Add(HttpUtility.HtmlDecode(r.Cells[0].Text), HttpUtility.HtmlDecode(r.Cells[1].Text));

                    //Valida se o código já existe, se sim troca true para a variável
                    if (r.Cells[0].Text.Equals(cod))
                        temCodigoInserido = true;
                }
                //Caso o código a ser inserido não exista, adiciona o código novo a lista, senão nada é feito, pois na lista de tags já terá o código
                if (!temCodigoInserido)
                    m_ItensGridView.Add(cod, descricao);

                gvw.DataSource = m_ItensGridView;
                gvw.DataBind();
                //Valida se vai aparecer o código dele na tela ou não
                if (mostrarCodigo)
                {
                    // The code column is hidden only through CSS, so its value still renders and
                    // can be read back by the methods below.
                    gvw.Columns[0].HeaderStyle.CssClass = "";
                    gvw.Columns[0].ItemStyle.CssClass = "";
                }
                else
                {
                    gvw.Columns[0].HeaderStyle.CssClass = "d-none";
                    gvw.Columns[0].ItemStyle.CssClass = "d-none";
                }

                if(gvw.Rows.Count > 0)
                    gvw.Visible = true;
            }
        }
        /// <summary>
        /// Remove item da dataGridView
        /// </summary>
        /// <param name="gvw"></param>
        /// <param name="e"></param>
        public static void RemoveItemGridView(ref GridView gvw, GridViewCommandEventArgs e)
        {
            if (e.CommandName.ToLower().Equals("excluir"))
            {
                //Recupera os itens do grid
                Dictionary<string, string> m_ItensGridView = new Dictionary<string, string>();

                foreach (GridViewRow r in gvw.Rows)
                {
                    //Valida se o registro é diferente do selecionado par remover
                    if (!r.Cells[0].Text.Equals(e.CommandArgument))
                        m_ItensGridView.Add(HttpUtility.HtmlDecode(r.Cells[0].Text), HttpUtility.HtmlDecode(r.Cells[1].Text));
                }

                gvw.DataSource = m_ItensGridView;
                gvw.DataBind();
            }
        }
        /// <summary>
        /// Retorna os itens do gridView em um lista de inteiros
        /// </summary>
        /// <param name="gvw"></param>
        /// <returns></returns>
        public static List<int> RetornaItensGridViewInt(ref GridView gvw)
        {
            List<string> ItensGridView = RetornaItensGridView(ref gvw);
            // Any cell that is not an integer throws FormatException; the long version behaves the
            // same way.
            return ItensGridView.ConvertAll(s => int.Parse(s));
        }
        /// <summary>
        /// Retorna os itens do gridView em um lista de long
        /// </summary>
        /// <param name="gvw"></param>
        /// <returns></returns>
        public static List<long> RetornaItensGridViewLong(ref GridView gvw)
        {
            List<string> ItensGridView = RetornaItensGridView(ref gvw);
            return ItensGridView.ConvertAll(s => long.Parse(s));
        }
        /// <summary>
        /// Retorna os itens do gridView em um dicionário
        /// </summary>
        /// <param name="gvw"></param>
        /// <returns></returns>
        public static Dictionary<string, string> RetornaItensGridViewDictionary(ref GridView gvw, int colunaChave = 0, int colunaValor = 1)
        {
            Dictionary<string, string> ItensGridView = new Dictionary<string, string>();
            foreach (GridViewRow r in gvw.Rows)
            {
                var chave = HttpUtility.HtmlDecode(r.Cells[colunaChave].Text);
                var valor = HttpUtility.HtmlDecode(r.Cells[colunaValor].Text);
                // The indexer overwrites, so duplicate keys keep the last row's value instead of
                // throwing.
                ItensGridView[chave] = valor;
            }
            return ItensGridView;
        }
        /// <summary>
        /// Retorna os itens do gridView em um lista de string
        /// </summary>
        /// <param name="gvw"></param>
        /// <returns></returns>
        public static List<string> RetornaItensGridView(ref GridView gvw, int coluna = 0, bool retornaItensString = false)
        {
            List<string> ItensGridView = new List<string>();
            foreach (GridViewRow r in gvw.Rows)
            {
                if (retornaItensString){
                    // Values are wrapped in single quotes as text, with no escaping of quotes
                    // already inside the value.
                    ItensGridView.Add("'"+HttpUtility.HtmlDecode(r.Cells[coluna].Text)+"'");
                }else{ 
                    ItensGridView.Add(HttpUtility.HtmlDecode(r.Cells[coluna].Text));
                }
            }
            return ItensGridView;
        }
        /// <summary>
        /// Retorna os itens marcados do gridView em um lista
        /// </summary>
        /// <param name="gvw"></param>
        /// <returns></returns>
        public static List<T> RetornaItensMarcadosGridView<T>(ref GridView gvw, string nomeComponenteCheckbox, string nomeComponenteRetorno = "")
        {
            List<T> ItensMarcadosGridView = new List<T>();
            Control componenteEncontrado; 
            foreach (GridViewRow r in gvw.Rows)
            {
                if (((CheckBox)r.FindControl(nomeComponenteCheckbox)).Checked == true)
                {
                    if (!string.IsNullOrWhiteSpace(nomeComponenteRetorno))
                    {
                        //Recupera o componente na linha e valida do que se trata para pegar o valor do componente
                        componenteEncontrado = r.FindControl(nomeComponenteRetorno);
                        string valor = "";
                        switch (componenteEncontrado) {
                            case TextBox s: valor = s.Text; break;
                            case Label s: valor = s.Text; break;
                            case Literal s: valor = s.Text; break;
                        }
                       // Only int and string are filled; for any other T the list stays empty even
                       // when rows are checked.
                       if (typeof(T) == typeof(int))
                            ItensMarcadosGridView.Add((T)(object)ConversorHelper.Int(valor));
                       else if (typeof(T) == typeof(string))
                            ItensMarcadosGridView.Add((T)(object)valor);
                    }
                    else
                    {
                        if (typeof(T) == typeof(int))
                            ItensMarcadosGridView.Add((T)(object)r.RowIndex);
                        else if (typeof(T) == typeof(string))
                            ItensMarcadosGridView.Add((T)(object)r.RowIndex.ToString());
                    }
                }
            }
            return ItensMarcadosGridView;
        }
    }
}
