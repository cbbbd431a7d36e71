Imports System.Reflection
Imports Jalritor.ERP.PDV

''' <summary>
''' Finishing the sale in frmVendaFechamento, opened from the sale screen's Finish button.
''' </summary>
Public Class FechamentoTests
    Implements IClassFixture(Of TerminalComBanco)

    Private ReadOnly Banco As TerminalComBanco

    Public Sub New(Banco As TerminalComBanco)
        Me.Banco = Banco
    End Sub

    Private Shared Sub Chama(Tela As Form, Metodo As String, Optional e As EventArgs = Nothing)
        Tela.GetType().GetMethod(Metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tela, {Tela, If(e, EventArgs.Empty)})
    End Sub

    Private Shared Sub Tecla(Tela As Form, Tecla As Keys)
        Chama(Tela, Tela.GetType().Name & "_KeyDown", New KeyEventArgs(Tecla))
    End Sub

    ''' <summary>
    ''' A sale of 2 x 25,50 on the sale screen, then Finish: Acao runs on the closing screen.
    ''' </summary>
    Private Function Fecha(Respostas As Dialogos, Acao As Action(Of frmVendaFechamento), Optional Ajuste As Action(Of Entidades.Configuracoes) = Nothing) As frmVenda
        Banco.Entra(Ajuste)
        Dim Venda As New frmVenda
        Venda.Show()
        Campo(Of TextBox)(Venda, "txtProduto").Text = "10"
        Chama(Venda, "txtProduto_KeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
        Campo(Of TextBox)(Venda, "txtQuantidade").Text = "2"
        Campo(Of Button)(Venda, "btnAdicionar").PerformClick()
        Respostas.Quando(Of frmVendaFechamento)(Sub(f)
                                                    Try
                                                        Acao(f)
                                                    Finally
                                                        If f.Visible Then f.Close()
                                                    End Try
                                                End Sub)
        Campo(Of Button)(Venda, "btnFinalizaVenda").PerformClick()
        Return Venda
    End Function

    ''' <summary>
    ''' The pre-sale just recorded: header, items and titles.
    ''' </summary>
    Private Function PreVenda() As (Cabecalho As DataRow, Itens As DataTable, Titulos As DataTable)
        Dim Db = Banco.Db()
        Dim Cabecalho = Db.ConsultaSQLDataSet("SELECT TOP 1 * FROM TAB_PreVenda ORDER BY Cod DESC").Tables(0).Rows(0)
        Return (Cabecalho, Db.ConsultaSQLDataSet("SELECT * FROM TAB_PreVendaItens WHERE CodPreVenda = @Cod ORDER BY Cod", New SqlParameter("@Cod", Cabecalho("Cod"))).Tables(0),
                Db.ConsultaSQLDataSet("SELECT * FROM TAB_PreVendaTitulos WHERE CodPreVenda = @Cod ORDER BY Data, Cod", New SqlParameter("@Cod", Cabecalho("Cod"))).Tables(0))
    End Function

    ''' <summary>
    ''' F6 pays what is missing in cash; F2 records the sale (a terminal of pre-sales only) and the
    ''' sale screen starts a new one.
    ''' </summary>
    <Fact>
    Public Sub Dinheiro_PagaOQueFaltaEGravaAVenda()
        Using Respostas As New Dialogos
            Dim Total, Falta As String
            Using Venda = Fecha(Respostas, Sub(f)
                                               Total = Campo(Of Label)(f, "lblValorLiquido").Text
                                               Tecla(f, Keys.F6)
                                               Falta = Campo(Of Label)(f, "lblFalta").Text
                                               Tecla(f, Keys.F2)
                                           End Sub, Sub(c) c.PreVenda = 1)
                Assert.Equal("51,00", Total)
                Assert.Equal("0,00", Falta)
                Assert.Empty(Respostas.Mensagens)
                Assert.Empty(Respostas.Erros)
                Assert.Empty(Respostas.Fechados)
                Assert.Empty(Campo(Of DataGridView)(Venda, "dgwVenda").Rows)
            End Using
        End Using
        Dim Gravada = PreVenda()
        Assert.Equal(1, CInt(Gravada.Cabecalho("CodClientes")))
        Dim Item = Gravada.Itens.Rows.Cast(Of DataRow).Single()
        Assert.Equal((10, 2D, 51D), (CInt(Item("CodProdutos")), CDec(Item("Quantidade")), CDec(Item("Total"))))
        Assert.Equal({(1, 51D)}, Gravada.Titulos.Rows.Cast(Of DataRow).Select(Function(r) (CInt(r("CodFormasPagamento")), CDec(r("Valor")))))
    End Sub

End Class
