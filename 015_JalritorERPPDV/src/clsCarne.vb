''' <summary>
''' Builds a table with one row per queued installment and hands it to a report generator to produce
''' a payment booklet. Callers fill Parcelas through ADD, then call GerarCarne, which reads every
''' queued item in order and copies each field into a same-named column; only the field pb feeds the
''' "Parcela" column. The layout and printer come from modiPDV.Configuracao: layout 1 uses the
''' "Carne80mm" report, and only with the TicketEpson model is that report also printed straight to
''' the configured NFC-e printer; every other layout uses "Carne".
''' </summary>
Public Class clsCarne
    Dim modiPDV As New MOD_PDV
    Dim modiDB As New MOD_DB
    ''' <summary>
    ''' Items accumulate across calls: GerarCarne never clears the list, so calling it again also
    ''' includes the installments from earlier calls.
    ''' </summary>
    Public Parcelas As New iParcelas
    Public Class Parcela
        Public EmpresaCidade As String
        Public EmpresaUF As String
        Public CodClientes As Integer
        Public Cliente As String
        Public CPFCNPJ As String
        Public RGIE As String
        Public Documento As String
        Public pb As String
        Public Vencimento As Date
        Public Valor As Decimal
        Public ValorTotal As Decimal
        Public Empresa As String
        Public Endereco As String
        Public Telefone As String
        Public Mensagem As String
        Public TaxaJuros As Decimal
    End Class
    Public Class iParcelas
        ''' <summary>
        ''' The list is untyped; GerarCarne casts each item to Parcela in its For Each, so adding
        ''' any other kind of object fails there at run time.
        ''' </summary>
        Public Itens As New ArrayList
        Public Sub ADD(Parcela As Parcela)
            Itens.Add(Parcela)
        End Sub
    End Class

    Public Sub GerarCarne()
        ' No column types are given, so every column is a String column and dates and decimals are
        ' stored as text.
        Dim dt As New DataTable("dtCarne")
        dt.Columns.Add("EmpresaCidade")
        dt.Columns.Add("EmpresaUF")
        dt.Columns.Add("CodClientes")
        dt.Columns.Add("Cliente")
        dt.Columns.Add("CPFCNPJ")
        dt.Columns.Add("RGIE")
        dt.Columns.Add("Documento")
        dt.Columns.Add("Parcela")
        dt.Columns.Add("Vencimento")
        dt.Columns.Add("Valor")
        dt.Columns.Add("ValorTotal")
        dt.Columns.Add("Empresa")
        dt.Columns.Add("Endereco")
        dt.Columns.Add("Telefone")
        dt.Columns.Add("Mensagem")
        dt.Columns.Add("TaxaJuros")

        Dim dr As DataRow
        For Each i As Parcela In Parcelas.Itens
            dr = dt.NewRow
            dr("EmpresaCidade") = i.EmpresaCidade
            dr("EmpresaUF") = i.EmpresaUF
            dr("CodClientes") = i.CodClientes
            dr("Cliente") = i.Cliente
            dr("CPFCNPJ") = i.CPFCNPJ
            dr("RGIE") = i.RGIE
            dr("Documento") = i.Documento
            dr("Parcela") = i.pb
            dr("Vencimento") = i.Vencimento
            dr("Valor") = i.Valor
            dr("ValorTotal") = i.ValorTotal
            dr("Empresa") = i.Empresa
            dr("Endereco") = i.Endereco
            dr("Telefone") = i.Telefone
            Dim Mensagem As String = i.Mensagem
            If i.TaxaJuros > 0 Then
                ' The monthly rate is split into 30 days to give a per-day amount. For example,
                ' Valor 100 at 3% gives 100 * (3 / 30) / 100 = 0.10 per day. The note is appended
                ' to a copy of the Parcela's Mensagem, so the Parcela itself is not changed.
                If Not String.IsNullOrEmpty(Mensagem) Then Mensagem &= " "
                Mensagem &= "Taxa de Juros de " & i.TaxaJuros & "% a.m. (R$" & Format(((i.Valor * (i.TaxaJuros / 30)) / 100), "###,##0.00") & " ao dia de atrazo)"
            End If
            dr("Mensagem") = Mensagem
            dr("TaxaJuros") = i.TaxaJuros
            dt.Rows.Add(dr)
        Next
        ' The two lists are filled in step, so the parameter name and its value share the same
        ' index.
        Dim Parms, ValoresParms As New ArrayList
        Parms.Add("NaoImprimirEspacoDataPagamentoIdentificacaoCarne")
        ValoresParms.Add(modiPDV.RetornaNaoImprimirEspacoDataPagamentoIdentificacaoCarne)

        Dim Imp As New MOD_Impressao

        If modiPDV.Configuracao.LayoutCarne = 1 Then
            If modiPDV.Configuracao.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.TicketEpson Then
                ' This is the only call that passes True as the seventh argument, and its result
                ' is then printed.
                Dim r = Imp.GeraRelatorioReportViewer("Carne80mm", "PDF", Parms.ToArray, ValoresParms.ToArray, False, True, True, New DataTable() {dt})
                ' prn is typed As Object, so PrinterSettings and Print are resolved late-bound at
                ' run time.
                Dim prn As Object = New Jalritor.Util.Forms.Impressao.ReportPrintDocument(r.LocalReport, modiPDV.Configuracao.ImpressoraNFCe)
                prn.PrinterSettings.PrinterName = modiPDV.Configuracao.ImpressoraNFCe
                prn.Print()
            Else
                Dim r = Imp.GeraRelatorioReportViewer("Carne80mm", "PDF", Parms.ToArray, ValoresParms.ToArray, False, True, False, New DataTable() {dt})
            End If

        Else
            Dim r = Imp.GeraRelatorioReportViewer("Carne", "PDF", Parms.ToArray, ValoresParms.ToArray, False, True, False, New DataTable() {dt})
        End If

    End Sub
End Class
