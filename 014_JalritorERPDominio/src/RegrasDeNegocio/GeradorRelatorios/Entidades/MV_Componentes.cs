using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades
{
    /// <summary>
    /// Classe para carregar classe dos componentes que serão gerados no gerador de relatorios
    /// </summary>
    public class MV_Componentes
    {
        #region Propriedades para modal
        /// <summary>
        /// Gets or sets com qual origem o componente se relaciona
        /// </summary>
        public OrigemFiltrosParametros OrigemComponentes { get; set; } 

        /// <summary>
        /// Gets or sets codigo dos filtros e parâmetros que serão tratados pelo sistema
        /// </summary>
        public List<int> CodOrigemFiltrosParametros { get; set; } 
        #endregion

        /// <summary>
        /// Gets or sets list view na qual serão inseridos os campos.
        /// </summary>
        public ListView ListViewCampos { get; set; }
        /// <summary>
        /// Seta o Div de impressão existente na tela que chamou o gerador de relatórios
        /// </summary>
        public HtmlControl DivImpressao { get; set; }
        /// <summary>
        /// No control is created in this class, and CodOrigemFiltrosParametros has no initial
        /// value. Each of them is null until set.
        /// </summary>
        public DropDownList DropDownListArquivos { get; set; }

        /// <summary>
        /// seta o codigo do Arquivo de relatório personalizado
        /// </summary>
        public int CodGeradorRelatorioArquivos { get; set; }

        /// <summary>
        /// Seta o status atual da versão do relatório  
        /// </summary>
        public StatusVersaoGeradorRelatorios StatusVersaoGeradorRelatorios { get; set; }

        /// <summary>
        /// Seta o botão padrão da página para que o botão enter quando for pressionado tenha a funcionalidad da ação sugerida ao usuário
        /// </summary>
        public LinkButton LinkButtonPadrao { get; set; }

        /// <summary>
        /// Seta o GeradorRelatoriosFinalidade do Gerador de relatorios que foi carregado 
        /// </summary>
        public GeradorRelatoriosFinalidade GeradorRelatoriosFinalidade { get; set; }

        /// <summary>
        /// Seta se os parâmetros de tela existem na página
        /// </summary>
        public bool ParametrosTelaMenuExistentes { get; set; }

        /// <summary>
        /// Nullable so that "not informed" (null) stays distinct from false. MV_Campos carries the
        /// same pair.
        /// </summary>
        public bool? CarregarInscricoesCliente { get; set; }
        public bool? CarregarGrupoEconomicoCliente { get; set; }
    }
}
