' Shows a grid of rows loaded for one customer, whose code is passed to the constructor and kept
' for both the grid query and the three link handlers. On load the form applies the MOD_PDV
' colours, then MontaGrid binds the returned rows and restyles them cell by cell using the hidden
' Cor column and the help-text column. Each link handler builds an address from the configured
' LinkCadastroCliente and opens it with Process.Start, showing any failure in a message box.
Imports Jalritor.Integracoes

Partial Public Class frmPosicaoCliente
    Dim modiPDV As New MOD_PDV
    Dim codigoCliente As Integer
    ''' <summary>
    ''' One bold font shared by every help cell; it is disposed only when the form is disposed, so
    ''' it stays valid while the grid shows it.
    ''' </summary>
    Dim fonteAjuda As New Font("Microsoft Sans Serif", 8.5F, FontStyle.Bold)

    Public Sub New(ByVal CodClientes As Integer)
        InitializeComponent()
        ' Stored once here and read by MontaGrid and every link handler.
        codigoCliente = CodClientes

    End Sub

    Private Sub frmPosicaoCliente_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Activate()
        Try
            Me.BackColor = modiPDV.Cor1
            dgwPosicaoCliente.BackgroundColor = modiPDV.Cor1
            dgwPosicaoCliente.GridColor = modiPDV.Cor1
            dgwPosicaoCliente.RowsDefaultCellStyle.SelectionBackColor = modiPDV.Cor3
            dgwPosicaoCliente.RowsDefaultCellStyle.BackColor = modiPDV.Cor1
            dgwPosicaoCliente.ColumnHeadersDefaultCellStyle.BackColor = modiPDV.Cor2

            MontaGrid()
        Catch ex As Exception
            ' An error in styling or grid building skips the rest of the Try, but
            ' AjustarMensagemMenuFiscal below still runs.
            MsgBox(ex.Message)
        End Try
        modiPDV.AjustarMensagemMenuFiscal(Me)
    End Sub

    Private Sub MontaGrid()
        dgwPosicaoCliente.DataSource = modiPDV.CarregaDadosPosicaoCliente(codigoCliente)

        ' A count of one or less is treated as having no data: the grid is unbound and no column
        ' styling is attempted, since the named columns are only touched in the Else branch.
        If dgwPosicaoCliente.Rows.Count <= 1 Then
            dgwPosicaoCliente.DataSource = Nothing
            modiPDV.HabilitaForm(Me)
        Else


            ' Hidden from view but still read per row below to pick the Valor colour.
            dgwPosicaoCliente.Columns("Cor").Visible = False


            dgwPosicaoCliente.Columns("Valor").Width = 75
            dgwPosicaoCliente.Columns("Valor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            dgwPosicaoCliente.Columns("Valor").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgwPosicaoCliente.Columns("Descricao").Width = 347
            dgwPosicaoCliente.Columns("DescricaoAjuda").HeaderText = "Ajuda"
            dgwPosicaoCliente.Columns("DescricaoAjuda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopCenter
            dgwPosicaoCliente.Columns("DescricaoAjuda").Width = 45

            Dim i As Integer = 0

            For i = 0 To dgwPosicaoCliente.Rows.Count - 1


                ' Rows with an empty description get neither the percent suffix nor a colour.
                If Not dgwPosicaoCliente.Rows(i).Cells("Descricao").Value Is Nothing Then
                    If modiPDV.RetornaBranco(dgwPosicaoCliente.Rows(i).Cells("Descricao").Value.ToString).Contains("Percentual") Then
                        ' Appends text to the cell value, e.g. a Valor of 12 on a row whose
                        ' description contains Percentual is shown as 12%.
                        dgwPosicaoCliente.Rows(i).Cells("Valor").Value &= "%"
                    End If
                    ' Only these three names change the colour; any other value leaves the
                    ' default.
                    Select Case dgwPosicaoCliente.Rows(i).Cells("Cor").Value
                        Case "Red"
                            dgwPosicaoCliente.Rows(i).Cells("Valor").Style.ForeColor = Color.Red
                        Case "DeepSkyBlue"
                            dgwPosicaoCliente.Rows(i).Cells("Valor").Style.ForeColor = Color.DeepSkyBlue
                        Case "Green"
                            dgwPosicaoCliente.Rows(i).Cells("Valor").Style.ForeColor = Color.Green

                    End Select
                End If


                If Not IsNothing(dgwPosicaoCliente.Rows(i).Cells("DescricaoAjuda").Value) Then


                    Dim DescricaoAjuda As String = dgwPosicaoCliente.Rows(i).Cells("DescricaoAjuda").Value
                    ' The tooltip keeps the full help text with each <br> removed, e.g. A<br>B
                    ' becomes AB.
                    dgwPosicaoCliente.Rows(i).Cells("DescricaoAjuda").ToolTipText = DescricaoAjuda.Replace("<br>", "")

                    ' The cell text itself is reduced to a single ? marker when there is help
                    ' text, or blanked otherwise.
                    If Not String.IsNullOrWhiteSpace(DescricaoAjuda) Then
                        dgwPosicaoCliente.Rows(i).Cells("DescricaoAjuda").Value = "?"
                    Else
                        dgwPosicaoCliente.Rows(i).Cells("DescricaoAjuda").Value = String.Empty
                    End If
                    dgwPosicaoCliente.Rows(i).Cells("DescricaoAjuda").Style.Font = fonteAjuda

                End If
            Next

        End If

    End Sub

    Private Sub lnkConsultaFinanceiro_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkConsultaFinanceiro.LinkClicked
        Try
            ' UCase runs first because Replace here matches case-sensitively, so a link ending in
            ' cd_clientes.aspx still matches; the result ends in
            ' FN_LancamentosConsulta.aspx?CodClientes=42&Tipo=R for customer 42.
            System.Diagnostics.Process.Start(Replace(UCase(modiPDV.Configuracao.LinkCadastroCliente), "CD_CLIENTES.ASPX", "FN_LancamentosConsulta.aspx?CodClientes=") & codigoCliente & "&Tipo=R")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub frmPosicaoCliente_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Releases the font created with the form.
        fonteAjuda.Dispose()
    End Sub

    Private Sub lnkFichaCompras_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkFichaCompras.LinkClicked
        Try
            ' Same substitution as the financial link, producing CL_FichaCompras.aspx?CodClientes=
            ' followed by the code and no Tipo parameter.
            System.Diagnostics.Process.Start(Replace(UCase(modiPDV.Configuracao.LinkCadastroCliente), "CD_CLIENTES.ASPX", "CL_FichaCompras.aspx?CodClientes=") & codigoCliente)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub lnkCadastroCliente_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkCadastroCliente.LinkClicked
        Try
            ' No page substitution here: ?Cod= and the code are appended directly to the
            ' uppercased configured link.
            System.Diagnostics.Process.Start(UCase(modiPDV.Configuracao.LinkCadastroCliente) & "?Cod=" & codigoCliente)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
