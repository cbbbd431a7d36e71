' Prints an exchange ticket for a pre-sale when the configured printer model is an A4 PDF mode.
' Imprimir stores the pre-sale code, which both queries read later. GerarReportViewer loads the
' main report and its item subreport from embedded resources, fills the header from CarregarDados,
' and registers a handler that supplies item rows from CarregarDadosItens when the subreport
' renders. ImprimirReportViewer then either sends the report to the configured printer or renders
' it to a PDF in the temp folder and opens it.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports Microsoft.Reporting.WebForms
Imports System.Text
Imports Jalritor.ERP.PDV.Impressao.TicketTroca.ModelView
Imports Jalritor.NF_e
Imports Evvavex.Util
Imports Jalritor.Util.Forms.Impressao

Namespace Impressao.TicketTroca
Public Class TicketTroca

    Private _modiPDV As New MOD_PDV
    Private _modiDB As New MOD_DB

    ''' <summary>
    ''' Shared state for both queries; it stays 0 until Imprimir gets a positive code.
    ''' </summary>
    Private _codPreVenda As Integer = 0

    Friend WithEvents _rptViewer As New Microsoft.Reporting.WebForms.ReportViewer

    ''' <summary>
    ''' Does nothing for non-positive codes or for any printer model other than PDFA4 and
    ''' PDFA4_Auto.
    ''' </summary>
    Public Sub Imprimir(ByVal codPreVenda As Integer)
        If codPreVenda > 0 Then
            _codPreVenda = codPreVenda

            If _modiPDV.Configuracao.ModeloImpressora = ModeloImpressora_NFCE.PDFA4 Or
                _modiPDV.Configuracao.ModeloImpressora = ModeloImpressora_NFCE.PDFA4_Auto Then
                ImprimirReportViewer()
            End If

        End If
    End Sub
    Private Sub ImprimirReportViewer()

        Dim rel = GerarReportViewer()

        ' Only PDFA4 and PDFA4_Auto reach this point, so this branch is the PDFA4_Auto case: it
        ' prints directly to the printer named in the configuration.
        If _modiPDV.Configuracao.ModeloImpressora <> ModeloImpressora_NFCE.PDFA4 Then

            Dim docPrint = New ReportPrintDocument(rel.LocalReport, _modiPDV.Configuracao.ImpressoraNFCe)
            docPrint.PrinterSettings.PrinterName = _modiPDV.Configuracao.ImpressoraNFCe
            docPrint.Print()

        Else

            'Tamanho da Pagina
            Dim deviceInfo = "<DeviceInfo>"
            deviceInfo &= "<PageHeight>29.7cm</PageHeight>"
            deviceInfo &= "</DeviceInfo>"

            Dim bytes As Byte()
            Dim mimeType As String = String.Empty
            Dim encoging As String = String.Empty
            Dim extension As String = String.Empty

            Dim warnings As Microsoft.Reporting.WebForms.Warning() = Nothing
            Dim streamids As String() = Nothing

            Randomize()

            ' CInt rounds the value, so the number runs from 0 to 1000; for example, Rnd() =
            ' 0.4237 gives 424 and the file TicketTroca_424.PDF.
            Dim numeroAleatorio As Integer = CInt(Rnd() * 1000)

            rel.LocalReport.DisplayName = CStr(numeroAleatorio) & "_" & DateTime.Now.ToString("dd/MM/yyyy")
            bytes = rel.LocalReport.Render("PDF", deviceInfo, mimeType, encoging, extension, streamids, warnings)

            Dim caminho = $"{"TicketTroca_"}{numeroAleatorio}{".PDF"}"
            caminho = IO.Path.Combine(IO.Path.GetTempPath, caminho)

            ' An existing file with the same random name in the temp folder is overwritten.
            File.WriteAllBytes(caminho, bytes)
            ' Passing a file path lets the system open the PDF with whatever program handles that
            ' file type.
            Process.Start(caminho)

        End If

    End Sub

    Private Function GerarReportViewer() As Microsoft.Reporting.WebForms.ReportViewer

        _rptViewer.Visible = True

        Dim rptStream = New MemoryStream(My.Resources.Rec_TicketTroca.TicketTroca)
        _rptViewer.LocalReport.LoadReportDefinition(rptStream)
        Dim rptStreamIten = New MemoryStream(My.Resources.Rec_TicketTroca.TicketTrocaItem)
        ' The name given to the subreport must match the ReportPath checked in
        ' LocalReport_SubreportProcessing.
        _rptViewer.LocalReport.LoadSubreportDefinition("MV_TicketTrocaItem", rptStreamIten)

        AddHandler _rptViewer.LocalReport.SubreportProcessing, AddressOf Me.LocalReport_SubreportProcessing

        _rptViewer.LocalReport.DataSources.Clear()
        ' The header list holds at most one item, and it is empty when the pre-sale is not found.
        Dim listaItens = CarregarDados()

        _rptViewer.LocalReport.DataSources.Add(New Microsoft.Reporting.WebForms.ReportDataSource("MV_TicketTroca", listaItens))
        _rptViewer.LocalReport.Refresh()

        Return _rptViewer

    End Function

    ''' <summary>
    ''' Reads the pre-sale's company and city data. isnull turns missing text columns into empty
    ''' strings, so the string assignments below get text rather than DBNull. Only the first row is
    ''' used.
    ''' </summary>
    Private Function CarregarDados() As List(Of MV_TicketTroca)
        Dim listaItens As New List(Of MV_TicketTroca)

        Dim sql As New StringBuilder
        sql.AppendLine(" SELECT ")
        sql.AppendLine("    emp.Cod, ")
        sql.AppendLine("    isnull(emp.RazaoSocial, '') as RazaoSocial, ")
        sql.AppendLine("    isnull(emp.Endereco, '') as Endereco, ")
        sql.AppendLine("    isnull(emp.EnderecoNr, '') as EnderecoNr, ")
        sql.AppendLine("    isnull(emp.Bairro, '') as Bairro, ")
        sql.AppendLine("    isnull(cid.Descricao, '') as Cidade, ")
        sql.AppendLine("    isnull(cid.Estado, '') as Estado, ")
        sql.AppendLine("    isnull(emp.CEP, '') as CEP, ")
        sql.AppendLine("    isnull(emp.InscricaoEstadual, '') as InscricaoEstadual, ")
        sql.AppendLine("    isnull(emp.CNPJ, '') as CNPJ, ")
        sql.AppendLine("    isnull(pre.NumeroCupom, '') as NumeroCupom, ")
        sql.AppendLine("    pre.Data ")
        sql.AppendLine(" FROM TAB_PreVenda pre ")
        sql.AppendLine(" INNER JOIN TAB_Empresas emp ON pre.CodEmpresas = emp.Cod ")
        sql.AppendLine(" INNER JOIN TAB_Cidades cid ON emp.CodCidades = cid.Cod ")
        sql.AppendLine(" WHERE pre.Cod = " & _codPreVenda)
        Dim tabela As DataTable = _modiDB.GeraTabela(sql.ToString, "tab")

        If Not tabela Is Nothing AndAlso tabela.Rows.Count > 0 Then
            Dim r As DataRow = tabela.Rows(0)

            Dim item As New MV_TicketTroca
            item.Emp_Cod = ConversorHelper.Int(r("Cod"))
            item.Emp_RazaoSocial = r("RazaoSocial")
            ' Trim applies only to the street, number and district part. For example, "Rua A",
            ' "10", empty district, "X", "SP" gives "Rua A - 10 X/SP".
            item.Emp_Endereco = (r("Endereco") & " - " & r("EnderecoNr") & " " & r("Bairro")).ToString.Trim & " " & r("Cidade") & "/" & r("Estado")
            item.Emp_Cep = r("CEP")
            item.Emp_IE = r("InscricaoEstadual")
            item.Emp_CPFCNPJ = FormatHelper.CNPJ(r("CNPJ"))
            item.Nota_Numero = ConversorHelper.Int(r("NumeroCupom"))
            item.Nota_DataEmissao = ConversorHelper.Date(r("Data"))
            item.Nota_DataEmissaoFormatada = FormatHelper.Data(r("Data"))

            If File.Exists(_modiPDV.Configuracao.Logomarca) Then
                ' Using releases the file lock taken by Image.FromFile. Saving as JPEG gives the
                ' report the same format whatever the logo's original file type.
                Using img As Image = Image.FromFile(_modiPDV.Configuracao.Logomarca)
                    Dim ms As MemoryStream = New MemoryStream()
                    img.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                    item.Image = ms.ToArray
                End Using
            End If

            listaItens.Add(item)

        End If

        Return listaItens

    End Function

    ''' <summary>
    ''' Builds one item row per pre-sale item joined to its product; a missing quantity comes back
    ''' as 0.
    ''' </summary>
    Private Function CarregarDadosItens() As List(Of MV_TicketTrocaItem)
        Dim listaItens As New List(Of MV_TicketTrocaItem)

        Dim sql As New StringBuilder
        sql.AppendLine(" SELECT ")
        sql.AppendLine("    prod.Cod, ")
        sql.AppendLine("    isnull(prod.Descricao, '') as Descricao, ")
        sql.AppendLine("    isnull(prod.UnidadeVenda, '') as UnidadeVenda, ")
        sql.AppendLine("    isnull(preIt.Quantidade, 0) as Quantidade ")
        sql.AppendLine(" FROM TAB_PreVendaItens preIt ")
        sql.AppendLine(" INNER JOIN TAB_Produtos prod ON preIt.CodProdutos = prod.Cod ")
        sql.AppendLine(" WHERE preIt.CodPreVenda = " & _codPreVenda)
        Dim tabela As DataTable = _modiDB.GeraTabela(sql.ToString, "tab")

        If Not tabela Is Nothing AndAlso tabela.Rows.Count > 0 Then
            For i = 0 To tabela.Rows.Count - 1
                Dim r As DataRow = tabela.Rows(i)
                Dim item As New MV_TicketTrocaItem

                item.CodProduto = ConversorHelper.Int(r("Cod"))
                item.Produto = r("Descricao")
                item.UnidadeVenda = r("UnidadeVenda")
                item.Quantidade = ConversorHelper.Decimal(r("Quantidade"))

                listaItens.Add(item)
            Next
        End If

        Return listaItens

    End Function

    ''' <summary>
    ''' The report engine raises this event when it renders the subreport, and the item query runs
    ''' each time it does.
    ''' </summary>
    Private Sub LocalReport_SubreportProcessing(sender As Object, e As SubreportProcessingEventArgs)
        ' check your sub report name inside the if condition
        If e.ReportPath = "MV_TicketTrocaItem" Then
            ' set your data for the sub report here

            Dim listaItens = CarregarDadosItens()

            e.DataSources.Add(New Microsoft.Reporting.WebForms.ReportDataSource("MV_TicketTrocaItem", listaItens))

        End If
    End Sub

End Class
End Namespace
