' Builds the cash-withdrawal (Sangria) receipt as PDF bytes for one cash-closing record.
' GerarBytes stores the filters in a field, then GerarReportViewer loads the 80mm report
' definition and fills it through CarregarDados, which reads that field to query the latest entry
' of the closing. The rendered PDF is returned once, or merged with itself once per requested
' copy. Laser printer configurations get Nothing instead of bytes.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports Microsoft.Reporting.WebForms
Imports Evvavex.Util

Namespace Impressao.Caixa.Sangria
Public Class FiltrosSangria
    Public Property CodFinanceiroBancosCaixaFechamento As Integer
    Public Property NumeroViasSangria As Integer
End Class
End Namespace

Namespace Impressao.Caixa.Sangria.ModelView
Public Class MV_Fechamento
    Public Property Cod As Integer
    Public Property Valor As Decimal
    Public Property Observacao As String
    Public Property DescricaoEmpresa As String
    Public Property CNPJEmpresa As String
    Public Property TipoLancamento As Byte
    Public Property Hora As String
    Public Property Data As Date
    Public Property DescricaoBanco As String
    Public Property DescricaoUsuario As String
End Class
End Namespace

Namespace Impressao.Caixa.Sangria
Public Class Sangria
    Dim _modiPDV As New MOD_PDV
    Dim _modiDB As New MOD_DB
    ''' <summary>
    ''' Must be assigned before GerarReportViewer runs, since CarregarDados builds its query from
    ''' this field.
    ''' </summary>
    Dim _filtrosSangria As New FiltrosSangria 'Filtros(Is)

    ''' <summary>
    ''' One viewer instance is reused across calls, which is why its data sources are cleared on
    ''' every load.
    ''' </summary>
    Friend WithEvents _rptViewer As New ReportViewer

    Public Function GerarBytes(filtrosSangria As FiltrosSangria) As Byte()

        ' Only the laser model returns early; every other model continues to rendering.
        Select Case _modiPDV.Configuracao.ModeloImpressora
            Case NF_e.ModeloImpressora_NFCE.Impressora_Laser : Return Nothing
        End Select

        _filtrosSangria = filtrosSangria
        'Caregando ReportViewer
        Dim rpt As ReportViewer = GerarReportViewer()

        Dim extention As String = String.Empty
        Dim deviceInfo As String = String.Empty
        Dim encoding As String = String.Empty
        Dim warnings() As Warning = Nothing
        Dim streams() As String = Nothing

        Dim random As Integer
        Randomize()
        ' Rnd gives a value in [0, 1), so the product rounded to Integer lies between 0 and 1000.
        random = Rnd() * 1000
        rpt.LocalReport.DisplayName = random & "_" & Date.Now.ToString("dd/MM/yyyy")

        Dim deviceInfoRelatorio As String
        deviceInfoRelatorio = "<DeviceInfo>"
        deviceInfoRelatorio &= "<PageHeight>29.7cm</PageHeight>"
        deviceInfoRelatorio &= "</DeviceInfo>"

        ' Only the returned bytes are used; the output arguments filled by Render are ignored.
        Dim bytes As Byte() = rpt.LocalReport.Render("PDF", deviceInfoRelatorio, extention, deviceInfo, encoding, streams, warnings)


        ' Zero or negative copy counts fall to the Else branch and still yield one copy.
        If _filtrosSangria.NumeroViasSangria > 1 Then
            'Juntando Varios Pdfs Ao Invéz De Somente Um
            Dim pdfmerge As New Jalritor.Util.PDFMerge


            ' The same rendered bytes are added each time, e.g. a count of 3 produces one PDF
            ' holding three identical receipts.
            For index = 1 To _filtrosSangria.NumeroViasSangria
                pdfmerge.Add(bytes)
            Next

            Return pdfmerge.Marge.ToArray
        Else
            'Caso Deseje Somente Uma
            Return bytes

        End If

    End Function
    Private Function GerarReportViewer() As ReportViewer
        'Inicializando Report Com uma MemoryStream Na Versao De 80mm
        _rptViewer.Visible = True

        ' The report layout comes from an embedded resource, not from a file on disk.
        Dim fs As Object = New MemoryStream(My.Resources.Rec_Sangria.Sangria_80mm)
        _rptViewer.LocalReport.LoadReportDefinition(fs)

        'Limpando Data Sources Para Nao Ficar Duplicado Nos Prints De Varias Vias
        _rptViewer.LocalReport.DataSources.Clear()

        'Carregando Dados Para A List
        Dim dados = CarregarDados()

        'Atribuindo A Data A ReportSource
        _rptViewer.LocalReport.DataSources.Add(New ReportDataSource("MV_Sangria", dados))
        ' The data source name must match the dataset name inside the report definition, or the
        ' report cannot bind the rows.
        _rptViewer.LocalReport.Refresh()

        Return _rptViewer
    End Function
    Private Function CarregarDados() As List(Of ModelView.MV_Fechamento)

        Dim Sql As New StringBuilder

        With Sql

            ' Top 1 with the descending Cod order keeps only the newest entry of the closing, so
            ' the list holds at most one row; the inner joins drop it if the bank, company or user
            ' is missing.
            .AppendLine($" Select Top 1 fbcl.Cod,")
            .AppendLine($" 	fbcl.Data,")
            .AppendLine($" 	ban.Descricao as DescricaoBanco,")
            .AppendLine($" 	emp.Descricao as DescricaoEmpresa,")
            .AppendLine($" 	usu.Descricao as DescricaoUsuario,")
            .AppendLine($" 	emp.CNPJ as CNPJEmpresa,")
            .AppendLine($" 	fbcl.Valor,")
            .AppendLine($" 	fbcl.Observacao,")
            ' A null type becomes 0 so the Byte property always receives a value.
            .AppendLine($" 	isnull(fbcl.TipoLancamento,0) as TipoLancamento,")
            .AppendLine($" 	fbcl.Hora")
            .AppendLine($" From TAB_FinanceiroBancosCaixaFechamento fbc")
            .AppendLine($" Inner Join TAB_Bancos ban on fbc.CodBancos = ban.Cod")
            .AppendLine($" Inner Join TAB_Empresas emp on fbc.CodEmpresas = emp.Cod")
            .AppendLine($" Inner Join TAB_Usuarios usu on fbc.CodUsuariosCriacao = usu.Cod")
            .AppendLine($" Inner Join TAB_FinanceiroBancosCaixaFechamentoLancamento fbcl on fbc.Cod = fbcl.CodFinanceiroBancosCaixaFechamento")
            .AppendLine($" Where fbcl.CodFinanceiroBancosCaixaFechamento = {_filtrosSangria.CodFinanceiroBancosCaixaFechamento}")
            .AppendLine($" Order By fbcl.Cod Desc")

            Dim dt = _modiDB.GeraTabela(.ToString, "tab")

            ' Column aliases are chosen to equal the MV_Fechamento property names.
            Return ConversorHelper.DataTableToList(Of ModelView.MV_Fechamento)(dt)

        End With

    End Function

End Class
End Namespace
