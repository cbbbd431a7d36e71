using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System.Collections.Generic;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades
{
    /// <summary>
    /// No constructor initializes the lists, so Chave, CentrosCustoGridItens and ProdutosCRM stay
    /// null until assigned. MV_ImpressaoTela differs here, because it starts them empty.
    /// </summary>
    public class MV_RelatorioPersonalizado
    {
        #region | Propriedades

        /// <summary>
        /// Gets or sets modo de impressão do relatório
        /// </summary>
        public ModoImpressao ModoImpressao { get; set; }

        /// <summary>
        /// Gets or sets código do gerador de relatórios.
        /// </summary>
        public int CodGeradorRelatorios { get; set; }

        /// <summary>
        /// Gets or sets código do arquivo do gerador de relatórios
        /// </summary>
        public int CodArquivoGeradorRelatorios { get; set; }

        /// <summary>
        /// Gets or sets a finalidade do gerador de relatórios.
        /// </summary>
        public GeradorRelatoriosFinalidade Finalidade { get; set; }

        /// <summary>
        /// Gets or sets Lista de chaves principais para buscar no banco .
        /// </summary>
        public List<int> Chave { get; set; }

        /// <summary>
        /// Gets or sets a lista que representa a GridView da página que foi feita a ação para gerar o relatório.
        /// </summary>
        public ListView ListView { get; set; }

        /// <summary>
        /// Gets or sets a lista de itens do grid no modal individual de impressão
        /// </summary>
        public List<MV_CentrosCustoGridView> CentrosCustoGridItens { get; set; }

      
        /// <summary>
        /// Uses the same item type as MV_ImpressaoTela.ProdutosCRM, so one list can be handed from
        /// one class to the other.
        /// </summary>
        public List<MV_ProdutosCRMGridView> ProdutosCRM { get; set; }

        #endregion
    }
}
