Imports Jalritor.ERP.PDV

''' <summary>
''' The ERP's database (made as the PDV's, with TerminalComBanco's rows) on the SQL Server stand-in, and
''' the stand-in of the ERP's SOAP services working on it.
''' </summary>
Public NotInheritable Class ERPComServicos
    Implements IDisposable

    Public ReadOnly Banco As New TerminalComBanco("ERP")
    Public ReadOnly Servicos As New ServicosERP(Banco.Servidor.Porta)

    Public Sub Dispose() Implements IDisposable.Dispose
        Servicos.Dispose()
        Banco.Dispose()
    End Sub

End Class

''' <summary>
''' The terminal in web mode (Rede 0): it reads and writes the ERP's database through the ERP's SOAP
''' service (the stand-in), which URLWebService names.
''' </summary>
Public Class ModoWebTests
    Implements IClassFixture(Of ERPComServicos)

    Private ReadOnly Erp As ERPComServicos

    Public Sub New(Erp As ERPComServicos)
        Me.Erp = Erp
    End Sub

    ''' <summary>
    ''' Web mode on the stand-in; the terminal's own database (PDV) is not there.
    ''' </summary>
    Private Sub ConfiguraWeb(Optional Ajuste As Action(Of Entidades.Configuracoes) = Nothing)
        Terminal.Configura(Erp.Banco.Servidor, "PDV", Sub(c)
                                                          c.Rede = 0
                                                          c.URLWebService = Erp.Servicos.UrlAlvoLin
                                                          c.PreVenda = 1
                                                          c.CodTabelaPreco = 1
                                                          c.CodClientesConsumidorFinal = 1
                                                          c.CodVendedorPadrao = 1
                                                          c.CodNaturezaOperacaoPadrao = 1
                                                          c.Serie = "1"
                                                          If Ajuste IsNot Nothing Then Ajuste(c)
                                                      End Sub)
    End Sub

    ''' <summary>
    ''' formStart finds the service, the user of the ERP logs in, sells 2 x 25,50 in cash on a
    ''' pre-sale terminal, and the pre-sale is in the ERP's database.
    ''' </summary>
    <Fact>
    Public Sub FormStart_EntraEFinalizaAPreVendaNoERP()
        ConfiguraWeb()
        Using Respostas As New Dialogos
            Respostas.Quando(Of frmLogin)(Sub(f)
                                              f.Controls.Find("txtLogin", True).Single().Text = "caixa"
                                              f.Controls.Find("txtSenha", True).Single().Text = "123"
                                              CType(f.Controls.Find("btnEntrar", True).Single(), Button).PerformClick()
                                          End Sub)
            Respostas.Quando(Of frmVenda)(Sub(f)
                                              Respostas.Quando(Of frmVendaFechamento)(Sub(t)
                                                                                          For Each Tecla In {Keys.F6, Keys.F2}
                                                                                              t.GetType().GetMethod("frmVendaFechamento_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(t, {t, New KeyEventArgs(Tecla)})
                                                                                          Next
                                                                                      End Sub)
                                              Campo(Of TextBox)(f, "txtProduto").Text = "10"
                                              f.GetType().GetMethod("txtProduto_KeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f, New KeyPressEventArgs(ChrW(Keys.Enter))})
                                              Campo(Of TextBox)(f, "txtQuantidade").Text = "2"
                                              Campo(Of Button)(f, "btnAdicionar").PerformClick()
                                              Campo(Of Button)(f, "btnFinalizaVenda").PerformClick()
                                              Campo(Of ToolStripButton)(f, "tsbSair").PerformClick()
                                          End Sub)
            Dim Inicio As New formStart
            Inicio.Show()
            Dim Limite = Now.AddSeconds(90)
            While Not Inicio.IsDisposed AndAlso Now < Limite
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Assert.True(Inicio.IsDisposed)
            Assert.Empty(Respostas.Erros)
            Assert.Empty(Respostas.Mensagens)
        End Using
        Dim Db = Erp.Banco.Db()
        Dim PreVenda = Db.ConsultaSQLDataSet("SELECT TOP 1 * FROM TAB_PreVenda ORDER BY Cod DESC").Tables(0).Rows(0)
        Assert.Equal((1, 1), (CInt(PreVenda("CodClientes")), CInt(PreVenda("CodUsuariosCriacao"))))
        Dim Item = Db.ConsultaSQLDataSet("SELECT * FROM TAB_PreVendaItens WHERE CodPreVenda = " & PreVenda("Cod")).Tables(0).Rows.Cast(Of DataRow).Single()
        Assert.Equal((10, 2D, 51D), (CInt(Item("CodProdutos")), CDec(Item("Quantidade")), CDec(Item("Total"))))
        Dim Titulo = Db.ConsultaSQLDataSet("SELECT * FROM TAB_PreVendaTitulos WHERE CodPreVenda = " & PreVenda("Cod")).Tables(0).Rows.Cast(Of DataRow).Single()
        Assert.Equal((1, 51D), (CInt(Titulo("CodFormasPagamento")), CDec(Titulo("Valor"))))
    End Sub

End Class
