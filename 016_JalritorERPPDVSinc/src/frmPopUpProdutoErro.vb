' A popup that, if the connection check passes, shows one product's items from one synced sale in
' a grid, with the grade line/column and quantity. The caller sets both keys through the
' constructor before the form loads.
Option Compare Text

Imports Jalritor.Util.Forms

Public Class frmPopUpProdutoErro

    Private SQL As String
    Private ModDB As New MOD_DB
    Dim modi As New MOD_Modulo
    Dim mensagem As String
    Public CodProdutos As Integer
    Public IDVenda As String

    Public Sub New(ByVal CodProdutos As Integer, ByVal IDVenda As String)
        InitializeComponent()
        Me.CodProdutos = CodProdutos
        Me.IDVenda = IDVenda
    End Sub

    Private Sub frmPopUpProdutoErro_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' A non-empty returned message means the check failed, so loading stops and the grid stays
        ' unbound.
        mensagem = modi.TestaConexoes(True, False, False)
        If Not mensagem = String.Empty Then
            MsgBox(mensagem, MsgBoxStyle.Information, "Atenção")
            Exit Sub
        End If

        Me.Activate()

        SQL = "Select convert(varchar, it.CodProdutos) + ' - ' + prod.Descricao as Produto, "
        SQL &= " grt.Linha + ' / ' + grt.Coluna as Grade, "
        SQL &= " it.Quantidade "
        SQL &= " From TAB_SincVendasItens it "
        SQL &= " Inner Join TAB_Produtos prod on prod.Cod = it.codProdutos "
        SQL &= " Inner Join TAB_ProdutosGradeTipo grt on grt.Cod = it.CodProdutosGradeTipo "
        SQL &= " Where it.codProdutos = " & CodProdutos
        ' Quotes are doubled so the sale ID stays inside its SQL string literal, while the integer
        ' product code is concatenated directly.
        SQL &= " And it.IDVenda = '" & Replace(IDVenda, "'", "''") & "'"

        dgwGrades.DataSource = ModDB.GeraTabela(SQL, "tab")

        ' Columns are looked up by the SQL aliases, so renaming an alias breaks these lines.
        If dgwGrades.RowCount > 0 Then

            Me.dgwGrades.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            dgwGrades.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            dgwGrades.Columns.Item("Produto").Width = 326
            dgwGrades.Columns.Item("Grade").Width = 150
            dgwGrades.Columns.Item("Quantidade").Width = 80
            ' With this format, 1234.5 displays as 1,234.50 under the current culture's
            ' separators.
            dgwGrades.Columns.Item("Quantidade").DefaultCellStyle.Format = "###,##0.00"
            dgwGrades.Columns.Item("Quantidade").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight

        End If

    End Sub
End Class
