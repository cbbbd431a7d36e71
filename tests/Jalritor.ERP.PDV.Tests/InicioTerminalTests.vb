Imports Jalritor.ERP.PDV

''' <summary>
''' The program's start as My.Application runs it: formStart, in local mode (Rede 1) on the SQL
''' Server stand-in, creates the missing database, and a user recorded in it logs in and reaches the
''' sale screen.
''' </summary>
Public Class InicioTerminalTests
    Implements IClassFixture(Of SqlServerStub)

    Private ReadOnly Servidor As SqlServerStub

    Public Sub New(Servidor As SqlServerStub)
        Me.Servidor = Servidor
    End Sub

    <Fact>
    Public Sub FormStart_CriaOBancoELoginAbreAVenda()
        Dim Base As String = "PDV" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Terminal.Configura(Servidor, Base)
        Dim VendaAberta As Boolean = False

        Using Respostas As New Dialogos
            ' The web service is not there: the address prompt is left empty, as an operator of a
            ' terminal on its own database does.
            Respostas.Quando(Of Form)(Sub(f) f.DialogResult = DialogResult.Cancel, "Endereço Sistema")
            Respostas.Quando(Of frmLogin)(Sub(f)
                                              Dim Db As New MOD_DB
                                              Assert.Equal("", Db.ExecutaSQLDBLocal("Insert Into TAB_Usuarios (Cod, Login, Senha, Ativo) Values (1, 'caixa', '123', 1)"))
                                              f.Controls.Find("txtLogin", True).Single().Text = "caixa"
                                              f.Controls.Find("txtSenha", True).Single().Text = "123"
                                              CType(f.Controls.Find("btnEntrar", True).Single(), Button).PerformClick()
                                          End Sub)
            Respostas.Quando(Of frmVenda)(Sub(f)
                                              VendaAberta = True
                                              Campo(Of ToolStripButton)(f, "tsbSair").PerformClick()
                                          End Sub)
            ' My.Application shows formStart; it closes itself once the login closes.
            Dim Inicio As New formStart
            Inicio.Show()
            Dim Limite = Now.AddSeconds(60)
            While Not Inicio.IsDisposed AndAlso Now < Limite
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Assert.True(Inicio.IsDisposed)

            Assert.Contains("Banco de dados não foi encontrado. Deseja criá-lo?", Respostas.Mensagens)
            Assert.Empty(Respostas.Erros)
            Assert.Empty(Respostas.Fechados)
            Assert.True(VendaAberta, String.Join(" | ", Respostas.Mensagens))
        End Using
        Dim Conf = New MOD_PDV().Configuracao
        Assert.Equal("caixa", Conf.UltimoUsuarioLogin)
        Assert.Equal(1, Conf.CodUsuarioLogado)
    End Sub

End Class
