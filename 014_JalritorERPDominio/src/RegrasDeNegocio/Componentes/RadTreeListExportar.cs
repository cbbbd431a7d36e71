/*
 * Exports a copy of a tree list to Excel or PDF after setting which levels are expanded. The
 * constructor clones the tree for the page. In Personalizada mode it also passes a
 * RadTreeListItensExpandidos to the clone, and Imprimir later reads it to reopen the same items.
 * Imprimir sets the footer, expands or collapses according to the analysis type, and rebinds. It
 * then applies the shared export settings and the chosen format's layout, and exports.
 */
using System.ComponentModel;
using System.Linq;
using System.Web.UI;
using System.Web.UI.WebControls;
using Jalritor.Util.UI.Controls;
using Telerik.Web.UI;
using RadTreeList = Jalritor.Util.UI.Controls.RadTreeList;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    using Page = Jalritor.Util.UI.Controls.Page;
    public class RadTreeListExportar
    {
        private readonly RadTreeList _radTreeList;
        private readonly RadTreeListItensExpandidos _itensExpandidos;
        private readonly TipoAnaliseExportacao _tipoAnaliseExportacao;
        private readonly TipoAnaliseExportacaoPersonalizada _tipoAnaliseExportacaoPersonalizada;
        public RadTreeList RadTreeList => _radTreeList;

        public RadTreeListExportar(RadTreeList radTreeList, Page page
            , TipoAnaliseExportacao tipoAnaliseExportacao
            , TipoAnaliseExportacaoPersonalizada tipoAnaliseExportacaoPersonalizada = default(TipoAnaliseExportacaoPersonalizada)
            , string idClone = "")
        {
            _tipoAnaliseExportacao = tipoAnaliseExportacao;
            _tipoAnaliseExportacaoPersonalizada = tipoAnaliseExportacaoPersonalizada;
            // For Sintetica and Analitica the object stays null, Clone receives null, and only the
            // Personalizada branch of Imprimir reads it.
            if (_tipoAnaliseExportacao == TipoAnaliseExportacao.Personalizada)
                _itensExpandidos = new RadTreeListItensExpandidos();

            _radTreeList = radTreeList.Clone(page, _itensExpandidos, idClone);
        }

        public void Imprimir(TipoExportacao tipoExportacao, string nomeArquivo, bool calculaTotalizadores)
        {
            if (calculaTotalizadores)
                _radTreeList.ShowFooter = true;
            else
                _radTreeList.ShowFooter = false;

            _radTreeList.IsExporting = true;

            switch (_tipoAnaliseExportacao)
            {
                case TipoAnaliseExportacao.Sintetica:
                    // Sintetica shows only top-level items, while Analitica opens every level.
                    _radTreeList.CollapseAllItems();

                    break;
                case TipoAnaliseExportacao.Analitica:
                    _radTreeList.ExpandAllItems();

                    break;
                case TipoAnaliseExportacao.Personalizada:
                    _radTreeList.CollapseAllItems();

                    // ImpressaoAgrupamentosExpandidos opens every item down to the deepest level
                    // recorded in MaiorNivel, while the other option reopens only the recorded
                    // items.
                    if (_tipoAnaliseExportacaoPersonalizada == TipoAnaliseExportacaoPersonalizada.ImpressaoAgrupamentosExpandidos)
                    {
                        _radTreeList.ExpandToLevel(_itensExpandidos.MaiorNivel);
                    }
                    else
                    {
                        // Levels are handled in order from 0 to MaiorNivel - 1. The rebind after
                        // each level lets the next pass find children that appear only once their
                        // parent is expanded. Example: with MaiorNivel 2, pass 0 expands the
                        // recorded root items, and pass 1 expands the recorded level-1 items among
                        // the rows that rebind produced.
                        for (int i = 0; i < _itensExpandidos.MaiorNivel; i++)
                        {
                            _radTreeList.BloquearDataBind = true;

                            foreach (var itemExpandido in _itensExpandidos.Itens.Where(x => x.HierarchyIndex.NestedLevel == i))
                            {
                                // Any exception while matching or expanding one item is swallowed,
                                // so that item stays collapsed and the loop goes on.
                                try
                                {
                                    // Recorded items are matched to the clone's items by the
                                    // string form of their "cod" data key. An item with no match
                                    // is skipped, and each match is opened by one level.
                                    var originalDataKey = itemExpandido.GetDataKeyValue("cod").ToString();
                                    var item = _radTreeList.Items.Where(x => x.GetDataKeyValue("cod").ToString() == originalDataKey).FirstOrDefault();

                                    if (item != null)
                                        _radTreeList.ExpandItemToLevel(item, 1);
                                }
                                catch
                                {
                                }
                            }

                            _radTreeList.BloquearDataBind = false;
                            _radTreeList.Rebind();
                        }
                    }

                    break;
            }

            // The final rebind renders the tree with the expansion state chosen above before the
            // export starts.
            _radTreeList.Rebind();

            // Paging is ignored so every row of the rebound tree is exported.
            _radTreeList.ExportSettings.IgnorePaging = true;
            _radTreeList.ExportSettings.ExportMode = TreeListExportMode.Snapshot;
            _radTreeList.ExportSettings.OpenInNewWindow = true;
            _radTreeList.ExportSettings.FileName = nomeArquivo;

            switch (tipoExportacao)
            {
                case TipoExportacao.Excel:
                    _radTreeList.GridLines = TreeListGridLines.Both;

                    // The expand/collapse cells get empty text, so no toggle labels appear in the
                    // file.
                    _radTreeList.ExportSettings.Excel.ExpandCollapseCellStyle.ExpandText = "";
                    _radTreeList.ExportSettings.Excel.ExpandCollapseCellStyle.CollapseText = "";
                    _radTreeList.ExportSettings.Excel.ShowGridlines = true;

                    _radTreeList.ExportSettings.Excel.HeaderStyle.Font.Size = new FontUnit(10);
                    _radTreeList.ExportSettings.Excel.HeaderStyle.Font.Bold = true;

                    _radTreeList.ExportToExcel();

                    break;
                case TipoExportacao.PDF:

                    // Page size follows the same rule as the grid export: the header widths of
                    // visible columns plus a 74-pixel border. Up to 1122 pixels the width is
                    // raised to at least 793 and the height is width / 0.70707; otherwise the
                    // height is width × 0.70707. Example: columns totalling 1000 give 1074 and a
                    // height of about 1519. Unlike the grid, column export flags are not checked.
                    var largura = 0d;
                    var larguraBorda = 74d;

                    foreach (TreeListColumn col in _radTreeList.Columns)
                        if (col.Visible)
                            largura += col.HeaderStyle.Width.Value;

                    largura += larguraBorda;

                    double altura; //Folha A pagitnada (21.0 x 29.7 cm)

                    if (largura <= 1122)
                    {
                        if (largura < 793)
                            largura = 793;

                        altura = largura / 0.70707;
                    }
                    else
                    {
                        altura = largura * 0.70707;
                    }

                    int _altura = Evvavex.Util.ConversorHelper.Int(altura);
                    int _largura = Evvavex.Util.ConversorHelper.Int(largura);
                    int margem = Evvavex.Util.ConversorHelper.Int(larguraBorda / 2);

                    // The expand/collapse column gets zero width, so the page holds only the data
                    // columns counted above.
                    _radTreeList.ExpandCollapseColumnWidth = Unit.Pixel(0);
                    _radTreeList.ExportSettings.Pdf.PageHeight = Unit.Pixel(_altura);
                    _radTreeList.ExportSettings.Pdf.PageWidth = Unit.Pixel(_largura);
                    _radTreeList.ExportSettings.Pdf.PageRightMargin = Unit.Pixel(margem);
                    _radTreeList.ExportSettings.Pdf.PageLeftMargin = Unit.Pixel(margem);
                    _radTreeList.ExportSettings.Pdf.PageTopMargin = Unit.Pixel(80);
                    _radTreeList.ExportSettings.Pdf.PageBottomMargin = Unit.Pixel(40);
                    _radTreeList.ExportSettings.Pdf.ExpandCollapseCellStyle.ExpandText = "";
                    _radTreeList.ExportSettings.Pdf.ExpandCollapseCellStyle.CollapseText = "";
                    _radTreeList.ExportSettings.Pdf.HeaderStyle.Font.Size = new FontUnit(10);
                    _radTreeList.ExportSettings.Pdf.HeaderStyle.Font.Bold = true;
                    _radTreeList.ExportSettings.Pdf.AllowAdd = true;
                    _radTreeList.ExportSettings.Pdf.AllowCopy = true;
                    _radTreeList.ExportSettings.Pdf.AllowModify = true;
                    _radTreeList.ExportSettings.Pdf.AllowPrinting = true;
                    _radTreeList.GridLines = TreeListGridLines.Both;

                    _radTreeList.ExportToPdf();

                    break;
            }
        }

        public enum TipoAnaliseExportacao
        {
            [Description("Sintética")]
            Sintetica = 1,
            [Description("Analítica")]
            Analitica = 2,
            [Description("Personalizada")]
            Personalizada = 3
        }

        public enum TipoAnaliseExportacaoPersonalizada
        {
            [Description("Impressão conforme tela")]
            ImpressaoConformeTela = 1,
            [Description("Impressão com agrupamentos expandidos")]
            ImpressaoAgrupamentosExpandidos = 2
        }

        public enum TipoExportacao
        {
            PDF = 1,
            Excel = 2
        }
    }
}
