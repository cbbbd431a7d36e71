using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System.Collections.Generic;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades
{
    /// <summary>
    /// Carries what a screen passes on to printing: keys, grid items and how the report should be
    /// printed.
    /// </summary>
    public class MV_ImpressaoTela
    {
        #region | Modo de Impressão

        public ModoImpressao ModoImpressao { get; set; }
       
        #endregion


        #region | Flag booleana

        /// <summary>
        /// Gets or sets a flag que indica se o usuário irá imprimir e retornar arquivo ou apenas retornar arquivo.
        /// </summary>
        public bool RetornarBytes { get; set; }

        /// <summary>
        /// Gets or sets a flag que indica qual modal de impressão será aberto, a de relatório parametrizável para seleção de campos ou apenas a criada para usuário inserir código(s).
        /// </summary>
        public bool AbriuModalParametrosImpressao { get; set; }

        /// <summary>
        /// Gets or sets a flag que indica se a modal de parametros de impressao sera aberta
        /// </summary>
        public bool AbrirModalParametrosImpressao { get; set; }
        #endregion

        /// <summary>
        /// The lists start empty rather than null, so callers can add keys and grid items directly.
        /// ModoImpressao defaults to PaginaBranca. StatusVersaoGeradorRelatorios and the other
        /// scalar properties keep their type defaults.
        /// </summary>
        public MV_ImpressaoTela()
        {
            Chaves = new List<int>();
            CentrosCustoGridItens = new List<MV_CentrosCustoGridView>();
            ProdutosCRM = new List<MV_ProdutosCRMGridView>();
            ModoImpressao = ModoImpressao.PaginaBranca;
            CodGeradorRelatorios = new List<int>();
        }

        #region | Propriedades Class

        public List<int> Chaves { get; set; }

        /// <summary>
        ///  Gets or sets lista de códigos para gerar relatório personalizado
        /// </summary>
        public List<int> CodGeradorRelatorios { get; set; }



        /// <summary>
        /// Gets or sets status versão do gerador de relatórios.
        /// </summary>
        public StatusVersaoGeradorRelatorios StatusVersaoGeradorRelatorios { get; set; }

        /// <summary>
        /// Gets or sets os parametros do metodo da tela chamado
        /// </summary>
        public string ParametrosMetodoTela { get; set; }

        #endregion




        #region | Propriedades Modal

        /// <summary>
        /// Unlike the lists, ListView has no initial value and stays null until a screen assigns
        /// it.
        /// </summary>
        public ListView ListView { get; set; }
        public List<MV_CentrosCustoGridView> CentrosCustoGridItens { get; set; }
        public List<MV_ProdutosCRMGridView> ProdutosCRM { get; set; }

        /// <summary>
        /// Código do gerar relatórios personalizado utilizado para geração do individual dele
        /// </summary>
        public int CodImpressaoGeradorRelatorios { get; set; }



        /// <summary>
        /// Indica se ao chamar no modo individual ele irá retornar os bytes junto
        /// </summary>
        public bool GerarImpressaoRetornarBytes { get; set; }



        #endregion


    }
}
