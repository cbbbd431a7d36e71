' Builds and shows printable output: one method opens a file in the browser named in the MOD_PDV
' configuration, and the other builds a local RDLC report in a ReportViewer. The report method
' either returns the viewer or renders the report to a file in a temp folder and opens it. The
' shorter report overload passes zero width and height, which selects the default page sizes. Data
' tables are bound by their TableName. Parameter names and values are paired by index, after a
' leading logo parameter.
Imports Microsoft.Reporting.WebForms
Imports System.IO
Imports System.Data
Imports Jalritor.Util
Imports System.Text
Imports System.Web
Public Class MOD_Impressao


    Dim ModiPDV As New MOD_PDV
    ''' <summary>
    ''' Starts the configured browser with the quoted path and does not wait for it; Html is never
    ''' assigned after its declaration.
    ''' </summary>
    Public Function AbreHTML(Arquivo As String) As String

        Dim Html As String = ""
        Dim ModPDV As New MOD_PDV
        Shell(ModPDV.Configuracao.NavegadorHTML & " " & Chr(34) & Arquivo & Chr(34), AppWinStyle.MaximizedFocus, False, -1)

        Return Html

    End Function
    Public Function GeraRelatorioReportViewer(NomeArquivoRalatorio As String, TipoImpressao As String, ParametrosCampos As Object(), ParametrosValores As Object(), ModoImpressao As Boolean, Margem As Boolean, RetornaReportViewer As Boolean, ParamArray Tabelas() As DataTable) As ReportViewer
        Return GeraRelatorioReportViewer(NomeArquivoRalatorio, TipoImpressao, ParametrosCampos, ParametrosValores, ModoImpressao, Margem, 0, 0, RetornaReportViewer, Tabelas)
    End Function
    Public Function GeraRelatorioReportViewer(NomeArquivoRalatorio As String, TipoImpressao As String, ParametrosCampos As Object(), ParametrosValores As Object(), ModoImpressao As Boolean, Margem As Boolean, Width As Decimal, Height As Decimal, RetornaReportViewer As Boolean, ParamArray Tabelas() As DataTable) As ReportViewer

        Dim oReportViewer As New ReportViewer
        oReportViewer.LocalReport.EnableExternalImages = True
        ' A name containing ".rdlc" anywhere is used as given; otherwise the extension is
        ' appended.
        If NomeArquivoRalatorio.Contains(".rdlc") Then
            oReportViewer.LocalReport.ReportPath = Application.StartupPath & "\Relatorio\" & NomeArquivoRalatorio
        Else
            oReportViewer.LocalReport.ReportPath = Application.StartupPath & "\Relatorio\" & NomeArquivoRalatorio & ".rdlc"
        End If

        Dim oReportDataSources As ReportDataSource
        For Each Tabela As DataTable In Tabelas
            ' The report binds each table by its TableName, so that name must match a dataset name
            ' in the report definition.
            oReportDataSources = New ReportDataSource(Tabela.TableName, Tabela)
            oReportViewer.LocalReport.DataSources.Add(oReportDataSources)
        Next

        Dim LogoHtml = Application.StartupPath & "\Logo.png"
        Try
            ' Uses LogoMenor.jpg when it exists; if the check throws, Logo.png is kept.
            If File.Exists(Application.StartupPath & "\LogoMenor.jpg") Then
                LogoHtml = Application.StartupPath & "\LogoMenor.jpg"
            End If
        Catch ex As Exception

        End Try


        'Parametros
        Dim Parms(ParametrosCampos.Length) As ReportParameter
        ' Parms has one more slot than ParametrosCampos, and slot 0 holds the logo as a file URI.
        ' ParametrosValores needs at least as many entries as ParametrosCampos.
        Parms(0) = New ReportParameter("LogoMenor", "file:///" & LogoHtml)
        For index = 0 To ParametrosCampos.Length - 1
            Parms(index + 1) = New ReportParameter(ParametrosCampos(index).ToString, ParametrosValores(index).ToString)
        Next

        oReportViewer.LocalReport.SetParameters(Parms)

        oReportViewer.ShowRefreshButton = True
        oReportViewer.ShowZoomControl = True
        oReportViewer.ShowPageNavigationControls = True

        Dim mimtype As String = ""
        Dim encoding As String = ""
        Dim extension As String = ""
        Dim warnings() As Warning
        Dim streams() As String
        Dim deviceInfo As String = ""

        ' When Margem is True, deviceInfo stays empty and the renderer's own page settings apply.
        If Not Margem Then
            deviceInfo = "<DeviceInfo>"
            deviceInfo = deviceInfo & " <OutputFormat>PDF</OutputFormat>"
            If Width > 0 Then
                ' For example, a Width of 10.5 formats as "10.50", and any comma becomes a dot.
                ' With no size given, ModoImpressao True gives 29.7 x 21 cm, otherwise 21 x 27.9
                ' cm.
                deviceInfo = deviceInfo & String.Format(" <PageWidth>{0}cm</PageWidth>", Format(Width, "0.00").Replace(",", "."))
            Else
                If ModoImpressao Then
                    deviceInfo = deviceInfo & " <PageWidth>29.7cm</PageWidth>"
                Else
                    deviceInfo = deviceInfo & " <PageWidth>21cm</PageWidth>"
                End If

            End If
            If Height > 0 Then
                deviceInfo = deviceInfo & String.Format(" <PageHeight>{0}cm</PageHeight>", Format(Height, "0.00").Replace(",", "."))
            Else
                If ModoImpressao Then
                    deviceInfo = deviceInfo & " <PageHeight>21cm</PageHeight>"
                Else
                    deviceInfo = deviceInfo & " <PageHeight>27.9cm</PageHeight>"
                End If
            End If
            deviceInfo = deviceInfo & " <MarginTop>0.2cm</MarginTop>"
            deviceInfo = deviceInfo & " <MarginLeft>0.2cm</MarginLeft>"
            deviceInfo = deviceInfo & " <MarginRight>0.2cm</MarginRight>"
            deviceInfo = deviceInfo & " <MarginBottom>0.2cm</MarginBottom>"
            deviceInfo = deviceInfo & " <ColumnSpacing>0.13cm</ColumnSpacing>"
            deviceInfo = deviceInfo & "</DeviceInfo>"

        End If


        If Not RetornaReportViewer Then

            ' TipoImpressao selects the render format, yet the file below is always named with a
            ' .pdf extension.
            Dim bytes As Byte() = oReportViewer.LocalReport.Render(TipoImpressao, deviceInfo, mimtype, encoding, extension, streams, warnings)


            ' The temp folder sits under the application directory and is created on first use.
            Dim RElatorioTemp = My.Application.Info.DirectoryPath & "\Relatorio\Temp"
            If Not Directory.Exists(RElatorioTemp) Then
                Directory.CreateDirectory(RElatorioTemp)
            End If
            Dim RandomNumero As Integer
            Randomize()
            ' Rnd() lies in [0, 1), so the number is 1 to 150. A GUID is appended so each
            ' report gets its own file name.
            RandomNumero = Int(Rnd() * 150) + 1
            Dim NomeArquivo As String = "ExportedReport" & RandomNumero & "_" & Guid.NewGuid().ToString("N") & ".pdf"
            Dim fs As New FileStream(RElatorioTemp & "\" & NomeArquivo, FileMode.Create)
            fs.Write(bytes, 0, bytes.Length)
            fs.Close()
            ' The file opens with the program associated with its extension, and the caller gets
            ' Nothing back.
            System.Diagnostics.Process.Start(RElatorioTemp & "\" & NomeArquivo)
            Return Nothing
        Else
            ' The viewer is returned unrendered, so the deviceInfo built above is not used.
            Return oReportViewer
        End If


    End Function

End Class
