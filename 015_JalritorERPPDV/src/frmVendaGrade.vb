' Lets the user pick the grade of a product being sold. The constructor uses the given product and
' quantity, or, for an index of zero or more, reads the serialized sale item list and takes the
' product, quantity and current grade from that entry. It then fills the grade combo and
' preselects the grade. F4 or the button runs AdicionarGrade, which validates the choice, stores
' it in ItemVendaGrade and closes the form. When editing, it also writes the new grade back into
' the same item file.
Option Strict Off

Imports Jalritor.Util.Forms
Imports Jalritor.Util.UI


Public Class frmVendaGrade

    Dim modiPDV As New MOD_PDV
    Dim Mensagem As String

    Public Property CodProdutos As Integer
    Public Property IndexProduto As Integer
    Public Property Quantidade As Decimal

    Public Property ItemVendaGrade As Entidades.ItemVendaGrade


    ''' <summary>
    ''' The default -2, like any negative index, means a new item; only an index of 0 or more loads
    ''' a stored item, and an index past the list's end makes Item throw.
    ''' </summary>
    Public Sub New(codProdutos As Integer, quantidade As Decimal, Optional indexProduto As Integer = -2)

        ' Essa chamada é exigida pelo designer.
        InitializeComponent()

        Me.CodProdutos = codProdutos
        Me.IndexProduto = indexProduto
        Me.Quantidade = quantidade

        Me.ItemVendaGrade = New Entidades.ItemVendaGrade
        Me.ItemVendaGrade.Cod = 0

        'Caso esteje alternado um produto, carrega as infos
        If Me.IndexProduto > -1 Then
            Dim ListItens As New List(Of Entidades.ItemVenda)
            Entidades.Serializacao(Of Entidades.ItemVenda).Deserialize(ListItens, Entidades.Enumerados.pathArquivo.ItemVenda)
            Dim itemVenda As Entidades.ItemVenda = ListItens.Item(indexProduto)
            Me.CodProdutos = itemVenda.CodProdutos
            Me.Quantidade = itemVenda.Quantidade

            Dim lote As New Entidades.ItemVendaGrade
            lote.Cod = itemVenda.CodProdutosGradeTipo
            lote.Descricao = itemVenda.Grade
            Me.ItemVendaGrade = lote
        End If

        modiPDV.CarregaComboProdutosGrade(cmbCodGrade, modiPDV.Configuracao.CodEmpresas, Me.CodProdutos, True)
        ' Preselects Cod, which is 0 for a new item or the stored grade code when editing.
        ComboBoxAutoCompleteHelper.MostraCombo(cmbCodGrade, Me.ItemVendaGrade.Cod)

    End Sub

    Private Sub frmVendaLotes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Activate()
        Me.CarregaConfiguracoes()
        modiPDV.AjustarMensagemMenuFiscal(Me)
    End Sub

    Private Sub frmVendaLotes_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Teclado(e.KeyValue, e.Alt, e.Control, e.Shift)
    End Sub

    Private Sub Teclado(ByVal tecla As Integer, ByVal alt As Boolean, ByVal control As Boolean, ByVal shift As Boolean)
        Select Case tecla
            Case Keys.Escape
                Me.Close()
            Case Keys.F4
                Mensagem = AdicionarGrade()
                ' Failure is recognised only by "Erro" in the returned text; success returns an
                ' empty string, so InStr gives 0 and nothing is shown.
                If InStr(Mensagem, "Erro") <> 0 Then
                    MessageBox.Show(Mensagem, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else

                End If
        End Select
    End Sub

    Private Sub CarregaConfiguracoes()
        Me.BackColor = modiPDV.Cor1
        Me.btnAdicionar.BackColor = modiPDV.Cor1
        Application.DoEvents()
    End Sub

    Private Sub btnAdicionar_Click(sender As Object, e As EventArgs) Handles btnAdicionar.Click
        Mensagem = AdicionarGrade()
        If InStr(Mensagem, "Erro") <> 0 Then
            MessageBox.Show(Mensagem, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

        End If
    End Sub

    Private Function AdicionarGrade() As String

        ' The form is disabled while validating, so each early return re-enables it first.
        modiPDV.DesabilitaForm(Me)

        If modiPDV.RetornaBranco(cmbCodGrade.Item.Value) = "" Then
            modiPDV.HabilitaForm(Me)
            Return "Erro: Grade não informada!"
        End If

        If modiPDV.Configuracao.BloquearVendaEstoqueNegativo = True Then
            ' Checked only when negative stock is blocked: asking for 5 with 3 in stock for the
            ' chosen grade returns an error and keeps the previous ItemVendaGrade.
            If Me.Quantidade > modiPDV.RetornaEstoque(modiPDV.Configuracao.CodEmpresas, CodProdutos, cmbCodGrade.Item.Value) Then
                modiPDV.HabilitaForm(Me)
                Return "Erro: O produto não possui esta quantidade disponível em estoque!"
            End If
        End If

        Dim lote As New Entidades.ItemVendaGrade
        lote.Cod = CInt(modiPDV.RetornaZero(cmbCodGrade.Item.Value))
        lote.Descricao = modiPDV.RetornaBranco(cmbCodGrade.Item.Text)
        Me.ItemVendaGrade = lote

        ' The list is read again, the entry at IndexProduto gets the new code and description, and
        ' the whole list is written back.
        If Me.IndexProduto > -1 Then
            Dim ListItens As New List(Of Entidades.ItemVenda)
            Entidades.Serializacao(Of Entidades.ItemVenda).Deserialize(ListItens, Entidades.Enumerados.pathArquivo.ItemVenda)
            Dim itemVenda As Entidades.ItemVenda = ListItens.Item(IndexProduto)
            itemVenda.CodProdutosGradeTipo = lote.Cod
            itemVenda.Grade = lote.Descricao
            Entidades.Serializacao(Of Entidades.ItemVenda).Serialize(ListItens, Entidades.Enumerados.pathArquivo.ItemVenda)
        Else

        End If


        modiPDV.HabilitaForm(Me)
        Me.Close()

        Return String.Empty

    End Function

    Private Sub cmbCodGrades_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCodGrade.SelectedIndexChanged
        ' After a pick, focus moves to the add button so the user can confirm next.
        btnAdicionar.Select()
    End Sub
End Class
