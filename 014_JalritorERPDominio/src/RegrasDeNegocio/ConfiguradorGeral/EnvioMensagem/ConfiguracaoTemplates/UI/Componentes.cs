/*
 * Keeps a ListView of template variables in step with a message body. RetornaVariaveisExemplo
 * pulls each {{name}} out of the text, AtualizaVariaveis rebinds the rows and carries over known
 * values, and RetornaVariaveisListView reads the names and values back from the row controls. The
 * constructor's ListView is the one these methods use, while MontaVariaveisTemplate binds a
 * ListView passed in.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes.Entidades;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.UI
{
    public class Componentes
    {
        private readonly DataBaseEntities _db;

        private readonly ListView _listView;
        public Componentes(ListView listview = null, DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();

            _listView = listview;
        }

        /// <summary>
        /// When gambiarra is true and the row count already equals the number of variables found,
        /// the list is left as it is. The check compares counts only, not names.
        /// </summary>
        public void AtualizaVariaveis(string textoCorpo, List<MV_ComponenteTemplate> componentes = null, bool gambiarra = false)
        {
            var listaVariaveisExemplo = RetornaVariaveisExemplo(textoCorpo);
            if (gambiarra)
            {
                if (_listView.Items.Count() == listaVariaveisExemplo.Count)
                    return;
            }

            _listView.Items.Clear();

            // Each captured name is wrapped back in double braces, so "Olá {{nome}}" gives a row
            // named {{nome}}. Values come from componentes by exact, case-sensitive name, and
            // names with no match get null.
            var variaveis = listaVariaveisExemplo
                .Select((x, i) => new MV_ComponenteTemplate
                {
                    Nome = $"{{{{{x}}}}}",
                    TipoComponente = Util.TipoComponenteTemplate.Variavel,
                }).ToList();

            if (componentes != null)
            {
                foreach (var item in variaveis)
                {
                    item.Valor = componentes.Where(x => x.Nome == item.Nome).Select(x => x.Valor).FirstOrDefault();
                }
            }

            _listView.DataSource = variaveis;
            _listView.DataBind();
        }
        public void MontaVariaveisTemplate(int codTemplates, ListView listViewAgrupamentos)
        {
            var agrupamentosDaTemplate = new ConsultarComponentes(_db).Consultar(codTemplates);

            listViewAgrupamentos.DataSource = agrupamentosDaTemplate.ToList();
            listViewAgrupamentos.DataBind();

            TextBox txtValor;
            foreach (ListViewDataItem item in listViewAgrupamentos.Items)
            {
                txtValor = (TextBox)item.FindControl("txtValorVariavel");
            }
        }

        public void MontaVariaveisTemplate(ListView listViewAgrupamentos)
        {
            listViewAgrupamentos.DataBind();

            TextBox txtValor;
            foreach (ListViewDataItem item in listViewAgrupamentos.Items)
            {
                txtValor = (TextBox)item.FindControl("txtValorVariavel");
            }
        }

        public List<string> RetornaVariaveisExemplo(string exemplo)
        {
            // Captures one or more characters other than a closing brace between double braces.
            // For example, "A {{1}} e {{2}}" yields ["1","2"], and a repeated variable appears
            // once for each occurrence.
            string pattern = @"\{\{([^}]+)\}\}";

            Regex regex = new Regex(pattern);
            MatchCollection matches = regex.Matches(exemplo);
            var matrizVariaveis = new List<string>();

            foreach (Match match in matches)
            {
                matrizVariaveis.Add(match.Groups[1].Value);
            }

            return matrizVariaveis;
        }

        /// <summary>
        /// Reads the rows in display order. Only Nome and Valor are filled, and TipoComponente
        /// keeps its default.
        /// </summary>
        public List<MV_ComponenteTemplate> RetornaVariaveisListView()
        {
            var componentes = new List<MV_ComponenteTemplate>();
            foreach (ListViewDataItem item in _listView.Items)
            {
                componentes.Add(new MV_ComponenteTemplate()
                {
                    Nome = ((Label)item.FindControl("lblVariavel")).Text,
                    Valor = ((TextBox)item.FindControl("txtValorVariavel")).Text,
                });
            }

            return componentes;
        }
    }
}
