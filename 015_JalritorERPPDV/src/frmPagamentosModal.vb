' Lets the user edit the due date and value of one sale installment kept in the serialized
' installments file. The constructor reads that file, keeps the item at `RowIndex` and remembers
' its original value. Load shows the item, hiding the date for cash payments. Alterar reads the
' file again, checks that the value is above zero and the date is not before today, puts the
' edited item back at `RowIndex` and writes the list. A failed check leaves the form open; a save
' or other unexpected error is reported, and the form then closes.
Imports Evvavex.Util

Public Class frmPagamentosModal
    Private modiPDV As New MOD_PDV
    Private Mensagem As String
    ''' <summary>
    ''' Installment being edited, loaded once in the constructor and changed in place by
    ''' `btnAlterar_Click` before it is written back.
    ''' </summary>
    Private Parcela As Jalritor.ERP.PDV.Entidades.ParcelasVenda
    Private RowIndex As Integer
    Private ValorTotalVenda As Decimal = 0
    ''' <summary>
    ''' Value before any edit; `RetornaSaldo` adds it back so this installment's own amount is not
    ''' counted as already paid.
    ''' </summary>
    Private ValorParcelaOriginal As Decimal = 0

    Public Sub New(RowIndex As Integer, ValorTotalVenda As Decimal)
        Me.InitializeComponent()

        txtValor.Text = ""
        Me.ValorTotalVenda = ValorTotalVenda
        Me.RowIndex = RowIndex

        '--------------------------------------------

        Dim ParcelasVenda As New List(Of Entidades.ParcelasVenda)
        Entidades.Serializacao(Of Entidades.ParcelasVenda).Deserialize(ParcelasVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda)
        ' `RowIndex` must be a valid index into the stored list; otherwise `List.Item` throws and
        ' the form is never built.
        Parcela = ParcelasVenda.Item(Me.RowIndex)
        ValorParcelaOriginal = Parcela.Valor

    End Sub

    Private Sub frmPagamentosModal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Activate()

        Me.BackColor = modiPDV.Cor1
        btnAlterar.BackColor = modiPDV.Cor3
        txtData.BackColor = modiPDV.Cor5
        txtValor.BackColor = modiPDV.Cor5

        txtData.Text = Format(Parcela.Data, "dd/MM/yyyy")
        ' Shows at least one integer digit and exactly two decimals, with group separators from
        ' the current culture.
        txtValor.Text = Format(Parcela.Valor, "###,##0.00")

        ' Exact, case-sensitive text match; only this payment description hides the date field.
        If Parcela.DescricaoFormaPagamento = "Dinheiro" Then
            txtData.Visible = False
            lblData.Visible = False

            ' The button takes the date box's place and the form shrinks by 26 pixels to close the
            ' empty row.
            btnAlterar.Location = txtData.Location
            Height -= 26

        End If

    End Sub

    Private Sub btnAlterar_Click(sender As Object, e As EventArgs) Handles btnAlterar.Click
        '------------------------------------------------------------
        'valida campos data, valor
        '------------------------------------------------------------
        Try

            Dim ParcelasVenda As New List(Of Entidades.ParcelasVenda)
            ' Reading the file again means the save keeps the current file contents and replaces
            ' only the row at `RowIndex`.
            Entidades.Serializacao(Of Entidades.ParcelasVenda).Deserialize(ParcelasVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda)

            '------------------------------------------------------------
            ' valida campo valor (Parcela)
            '------------------------------------------------------------

            If modiPDV.RetornaZero(txtValor.Text) <= 0 Then
                ' `HabilitaForm` is called on every early exit and before the final close.
                MsgBox("Erro: " & "Valor Inválido, verifique!", MsgBoxStyle.Critical)
                txtValor.Select()
                modiPDV.HabilitaForm(Me)
                Exit Sub
            End If

            'atualiza parcela
            Parcela.Valor = Evvavex.Util.ConversorHelper.Decimal(txtValor.Text)

            '------------------------------------------------------------
            '* valida campo data
            '------------------------------------------------------------

            Try

                ' Text typed as eight digits without slashes, in ddMMyyyy order, gets slashes
                ' after the 2nd and 4th characters before parsing.
                If InStr(txtData.Text, "/") = 0 Then
                    txtData.Text = Mid(txtData.Text, 1, 2) & "/" & Mid(txtData.Text, 3, 2) & "/" & Mid(txtData.Text, 5, 4)
                End If
                ' `CDate` uses the current culture and throws on text it cannot parse; the inner
                ' Catch turns that into the "Data Inválida" message.
                txtData.Text = Format(CDate(txtData.Text), "dd/MM/yyyy")

                ' Today is compared with its time part removed, so a due date of today passes and
                ' only earlier days are rejected.
                If CDate(txtData.Text) < CDate(Format(Now, "dd/MM/yyyy")) Then
                    MsgBox("Erro: " & "Data de vencimento não pode ser anterior à data de emissão, verifique!", MsgBoxStyle.Critical)
                    txtData.Select()
                    modiPDV.HabilitaForm(Me)
                    Exit Sub
                End If

            Catch

                MsgBox("Erro: " & "Data Inválida, verifique!", MsgBoxStyle.Critical)
                txtData.Select()
                modiPDV.HabilitaForm(Me)
                Exit Sub

            End Try


            'atualiza parcela (continuação)
            Parcela.Data = CDate(Format(CDate(txtData.Text), "dd/MM/yyyy"))

            '---------------------------
            ' atualiza lista de parcelas
            '------------
            ParcelasVenda.Item(RowIndex) = Parcela

            '---------------------------
            ' salva lista
            '------------
            Entidades.Serializacao(Of Entidades.ParcelasVenda).Serialize(ParcelasVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda)

        Catch exp As Exception

            ' File or conversion errors land here; execution then falls through, and the form
            ' closes without saving.
            MsgBox("Erro: " & "Erro ao alterar a parcela: " & exp.Message, MsgBoxStyle.Critical)

        End Try

        modiPDV.HabilitaForm(Me)
        Close()

    End Sub

    Private Function RetornaSaldo(ParcelasVenda As List(Of Entidades.ParcelasVenda)) As Decimal
        ' Returns how much this installment may hold: total, minus the sum of all stored values,
        ' plus this one's original value. Example: total 100, stored 30 and 70, original 30 gives
        ' 100 − 100 + 30 = 30.
        Dim ValorTotal = Me.ValorTotalVenda
        Dim Pagamentos = Evvavex.Util.ConversorHelper.Decimal(ParcelasVenda.Sum(Function(x) x.Valor))

        Dim Resultado = ValorTotal - Pagamentos + Me.ValorParcelaOriginal

        Return Resultado

    End Function

    Private Sub txtValor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValor.KeyPress
        If e.KeyChar = ChrW(13) Then
            ' For cash payments the date is hidden, so Enter goes straight to the button.
            If txtData.Visible Then
                txtData.Select()
            Else
                btnAlterar.Select()
            End If
        End If
    End Sub

    Private Sub txtData_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtData.KeyPress
        If e.KeyChar = ChrW(13) Then
            btnAlterar.Select()
        End If
    End Sub

End Class
