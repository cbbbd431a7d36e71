/*
 * Exports a copy of a grid to Excel, Word or PDF. The constructor clones the grid for the given
 * page. Imprimir then sets the common export options and removes the temporary Excel column that
 * an earlier export may have left. It applies the chosen format's styling and page size and starts
 * the export on the master table.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Jalritor.Util;
using Jalritor.Util.UI.Controls;
using Telerik.Web.UI;
using RadGrid = Jalritor.Util.UI.Controls.RadGrid;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    using Page = Jalritor.Util.UI.Controls.Page;
    public class RadGridExportar
    {
        private readonly RadGrid _radGrid;

        public RadGrid RadGrid => _radGrid;

        public RadGridExportar(RadGrid radGrid, Page page)
        {
            // All later styling and column changes apply to this clone, which RadGrid exposes.
            _radGrid = radGrid.Clone(page);
        }

        public void Imprimir(string titulo, ModoImpressao modoImpressao, string nomeArquivo = "")
        {
            _radGrid.ExportSettings.ExportOnlyData = true;
            _radGrid.ExportSettings.IgnorePaging = true;
            _radGrid.ExportSettings.OpenInNewWindow = true;
            _radGrid.ExportSettings.UseItemStyles = true;
            // A blank file name falls back to the title with spaces turned into underscores, e.g.
            // "Contas a Pagar" becomes "Contas_a_Pagar".
            _radGrid.ExportSettings.FileName = !string.IsNullOrWhiteSpace(nomeArquivo) ? nomeArquivo : titulo.Replace(" ", "_");

            //Removo a coluna temporaria do MasterTable adicionada para exportar para excel
            //Workaround devido a bug do exportar excel do componente da telerik
            var gc = _radGrid.Columns.FindByUniqueNameSafe("ColunaExportarExcel");

            // Removing the column here means a second call on the same object starts without the
            // column from an earlier Excel export, and the Excel branch then adds it back only
            // once.
            if (gc != null)
                _radGrid.Columns.Remove(gc);

            switch (modoImpressao)
            {
                case ModoImpressao.Excel:
                    _radGrid.MasterTableView.GridLines = GridLines.Both;
                    _radGrid.MasterTableView.HeaderStyle.Font.Size = new FontUnit(10);
                    _radGrid.MasterTableView.HeaderStyle.Font.Bold = true;
                    _radGrid.MasterTableView.HeaderStyle.BackColor = System.Drawing.Color.Empty;
                    _radGrid.ExportSettings.Excel.DefaultCellAlignment = HorizontalAlign.Left;
                    _radGrid.ExportSettings.Excel.Format = GridExcelExportFormat.Xlsx;

                    //Adiciona uma coluna temporaria no MasterTable para exportar para excel
                    //Workaround devido a bug do exportar excel do componente da telerik                    
                    gc = new GridBoundColumn
                    {
                        HeaderText = string.Empty,
                        UniqueName = "ColunaExportarExcel",
                        DataField = "ColunaExportarExcel"
                    };

                    gc.HeaderStyle.Width = 0;
                    _radGrid.Columns.Add(gc);

                    _radGrid.MasterTableView.ExportToExcel();

                    break;
                case ModoImpressao.Word:
                    _radGrid.MasterTableView.GridLines = GridLines.Both;
                    _radGrid.MasterTableView.ExportToWord();

                    break;
                case ModoImpressao.PDF:

                    var largura = 0d;
                    var larguraBorda = 74d;

                    foreach (GridColumn col in _radGrid.Columns)
                        if (col.Visible && col.Exportable)
                            largura += col.HeaderStyle.Width.Value;

                    largura += larguraBorda;

                    double altura; //Folha A pagitnada (21.0 x 29.7 cm)

                    // Up to 1122 pixels the page is portrait: widths below 793 are raised to 793
                    // and the height is width / 0.70707. Wider tables get a landscape page with
                    // height width × 0.70707. Example: columns totalling 500 give 574, which is
                    // raised to 793, for a height of about 1121.5. Columns totalling 1426 give
                    // 1500 and a height of about 1060.6.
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

                    // ConversorHelper.Int turns the doubles into whole pixels before they become
                    // Unit values.
                    int intAltura = Evvavex.Util.ConversorHelper.Int(altura);
                    int intLargura = Evvavex.Util.ConversorHelper.Int(largura);
                    // Half the border goes to each side, so the space between the margins equals
                    // the column total whenever the width was not raised to the minimum.
                    int intMargem = Evvavex.Util.ConversorHelper.Int(larguraBorda / 2);

                    _radGrid.MasterTableView.HeaderStyle.Font.Size = FontUnit.Empty;
                    _radGrid.MasterTableView.HeaderStyle.Font.Bold = true;
                    // PDF headers keep their default font size, are bold, and share the light gray
                    // (232, 232, 232) of the cell borders.
                    _radGrid.MasterTableView.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(232, 232, 232);

                    _radGrid.ExportSettings.Pdf.PageHeight = Unit.Pixel(intAltura);
                    _radGrid.ExportSettings.Pdf.PageWidth = Unit.Pixel(intLargura);
                    _radGrid.ExportSettings.Pdf.PageRightMargin = Unit.Pixel(intMargem);
                    _radGrid.ExportSettings.Pdf.PageLeftMargin = Unit.Pixel(intMargem);
                    _radGrid.ExportSettings.Pdf.PageTopMargin = Unit.Pixel(80);
                    _radGrid.ExportSettings.Pdf.PageBottomMargin = Unit.Pixel(40);
                    _radGrid.ExportSettings.Pdf.AllowAdd = true;
                    _radGrid.ExportSettings.Pdf.AllowCopy = true;
                    _radGrid.ExportSettings.Pdf.AllowModify = true;
                    _radGrid.ExportSettings.Pdf.AllowPrinting = true;
                    _radGrid.ExportSettings.Pdf.ForceTextWrap = true;
                    _radGrid.ExportSettings.Pdf.DefaultFontFamily = "Arial";
                    _radGrid.ExportSettings.Pdf.BorderType = GridPdfSettings.GridPdfBorderType.HeaderAndBodyRows;
                    _radGrid.ExportSettings.Pdf.BorderStyle = GridPdfSettings.GridPdfBorderStyle.Solid;
                    _radGrid.ExportSettings.Pdf.BorderColor = System.Drawing.Color.FromArgb(232, 232, 232);
                    // The title is placed as an h2 heading in the centered middle cell of the page
                    // header.
                    _radGrid.ExportSettings.Pdf.PageHeader.MiddleCell.Text = $"<h2>{titulo}</h2>";
                    _radGrid.ExportSettings.Pdf.PageHeader.MiddleCell.TextAlign = GridPdfPageHeaderFooterCell.CellTextAlign.Center;
                    _radGrid.MasterTableView.ExportToPdf();

                    break;
            }
        }
    }
}
