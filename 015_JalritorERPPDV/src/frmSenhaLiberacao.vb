' Asks for a release login and password before a sale proceeds, and reports the outcome through
' public fields the caller reads after the form closes. On load, the form applies the MOD_PDV
' colour scheme. When the constructor was given a message, the form also enlarges its layout to
' show it. Pressing Enter moves focus from login to password to the OK button. OK validates the
' credentials through MOD_PDV and then checks the products passed in against that user's maximum
' discount. Only when both checks pass are Liberado and UsuarioLiberacao set and the form closed.
Imports Jalritor.ERP.PDV.Entidades
Imports Jalritor.Util.Forms
Imports System.Windows.Forms
Imports Evvavex.Util
Imports System.Text

Public Class frmSenhaLiberacao

    Private modiPDV As New MOD_PDV

    ''' <summary>
    ''' Stays False unless OK succeeds, so a dialog closed by Cancel or the window box reports no
    ''' release.
    ''' </summary>
    Public Liberado As Boolean = False
    Public UsuarioLiberacao As String = String.Empty
    Public MensagemExibicao As String
    Public WidthTelaOrigem, HeightTelaOrigem, LeftTelaOrigem, TopTelaOrigem As Decimal
    ''' <summary>
    ''' May be Nothing; the discount check treats Nothing and an empty list the same way and skips
    ''' itself.
    ''' </summary>
    Public _produtosLiberacao As List(Of ProdutoLiberacao)

    Public Sub New(Optional ByVal MensagemExebicao As String = "", Optional WidthTelaOrigem As Decimal = 0, Optional HeightTelaOrigem As Decimal = 0, Optional LeftTelaOrigem As Decimal = 0, Optional TopTelaOrigem As Decimal = 0, Optional produtosLiberacao As List(Of ProdutoLiberacao) = Nothing)

        InitializeComponent()
        Me.MensagemExibicao = MensagemExebicao
        Me.WidthTelaOrigem = WidthTelaOrigem
        Me.HeightTelaOrigem = HeightTelaOrigem
        Me.LeftTelaOrigem = LeftTelaOrigem
        Me.TopTelaOrigem = TopTelaOrigem
        _produtosLiberacao = produtosLiberacao
    End Sub

    ''' <summary>
    ''' Styling errors are swallowed so the form still opens, and AjustarMensagemMenuFiscal runs
    ''' after the Try either way.
    ''' </summary>
    Private Sub frmCliente_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Activate()

        Try
            Me.BackColor = modiPDV.Cor1

            txtMensagemExibicao.ForeColor = modiPDV.Cor4
            txtMensagemExibicao.BackColor = modiPDV.Cor1
            txtMensagemExibicao.ScrollBars = ScrollBars.None

            lblUsuario.ForeColor = modiPDV.Cor4
            lblSenha.ForeColor = modiPDV.Cor4

            txtLogin.BackColor = modiPDV.Cor5
            txtSenha.BackColor = modiPDV.Cor5

            btnOK.BackColor = modiPDV.Cor3
            btnCancelar.BackColor = modiPDV.Cor3

            txtLogin.Select()

            ' A non-empty message switches to the taller layout: form height 226, controls panel
            ' moved to y 63 and a 70-pixel message box. The vertical scroll bar is added only past
            ' 150 characters.
            If Not (MensagemExibicao = String.Empty) Then
                txtMensagemExibicao.Text = MensagemExibicao
                Me.Height = 226
                pnlComponetes.Location = New System.Drawing.Point(135, 63)
                txtMensagemExibicao.Height = 70
                txtMensagemExibicao.Font = New System.Drawing.Font("size", 12)
                If txtMensagemExibicao.Text.Length > 150 Then
                    txtMensagemExibicao.ScrollBars = ScrollBars.Vertical
                End If
            End If
        Catch ex As Exception

        End Try

        modiPDV.AjustarMensagemMenuFiscal(Me)
    End Sub

    Private Sub txtLogin_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtLogin.KeyPress
        ' Enter only advances focus and never submits, so the user still has to press OK.
        If e.KeyChar = vbCr Then
            txtSenha.Focus()
        End If
    End Sub

    Private Sub txtSenha_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtSenha.KeyPress
        If e.KeyChar = vbCr Then
            btnOK.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Closes without touching Liberado or UsuarioLiberacao, so the caller sees their defaults.
    ''' </summary>
    Private Sub btnCancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancelar.Click
        Me.Close()
        Call Application.DoEvents()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim codUsuario As Integer

        ' A returned code above zero means the credentials were accepted; zero or below is handled
        ' as a denial.
        codUsuario = modiPDV.VerificaSenhaLiberacao(txtLogin.Text, txtSenha.Text)

        If codUsuario > 0 Then
            'Busca do desconto máximo na senha de liberação

            Dim percentualDesconto As PercentualDescontoMaximoRetorno = VerificaPercentualDescontoProdutos(codUsuario)

            ' An empty result from VerificaErro on the discount message means every product is
            ' within the user's limit.
            If modiPDV.VerificaErro(percentualDesconto.MensagemErro) <> "" Then
                Liberado = False
                MessageBox.Show(percentualDesconto.MensagemErro, "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                Liberado = True
                UsuarioLiberacao = txtLogin.Text
                MessageBox.Show("Venda Liberada!", "Liberação!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            End If


        Else
            Liberado = False
            MessageBox.Show("Permissão Negada! Verifique o login e a senha e tente novamente.", "Liberação!", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Returns a result with no error message, which lets the release go through, when the network
    ''' type is Cliente, when there are no products, or when the user's maximum is zero or less.
    ''' </summary>
    Private Function VerificaPercentualDescontoProdutos(codUsuariosSenhaLiberacao As Integer) As PercentualDescontoMaximoRetorno
        Dim percentualDesconto As New Entidades.PercentualDescontoMaximoRetorno
        Dim confs As New Entidades.Configuracoes

        Serializacao(Of Configuracoes).Deserialize(confs, Enumerados.pathArquivo.Configuracao)

        If confs.Rede = Entidades.Enumerados.TipoRede.Cliente OrElse _produtosLiberacao Is Nothing Then Return percentualDesconto

        If (_produtosLiberacao Is Nothing OrElse _produtosLiberacao.Count = 0) Then Return percentualDesconto

        ' Reads the maximum discount column from TAB_Usuarios for the row whose Cod is the user
        ' code returned by the password check.
        Dim percentualDescontoMaximo = modiPDV.RetornaZero(modiPDV.PegaCampo("TAB_Usuarios", "PercentualDescontoMaximoSenhaLiberacao", codUsuariosSenhaLiberacao, "", "Cod"))
        If percentualDescontoMaximo <= 0 Then Return percentualDesconto

        Dim mensagemErro As New StringBuilder
        Dim produtosInvalidos As New List(Of String)
        If Not _produtosLiberacao Is Nothing Then
            For Each produto In _produtosLiberacao
                If produto.PrecoTabela > 0 Then
                    ' Discount is measured against the table price: PrecoTabela 50 and PrecoVenda
                    ' 42 give (50 - 42) / 50 * 100 = 16.00%. A table price of zero or less counts
                    ' as no discount, which also avoids a division by zero.
                    produto.PercentualDescontoProduto = ConversorHelper.Round(((produto.PrecoTabela - produto.PrecoVenda) / produto.PrecoTabela) * 100, 2)
                Else
                    produto.PercentualDescontoProduto = 0
                End If

                ' Both sides are rounded to two decimals, so a discount exactly equal to the
                ' maximum passes. With a 15% maximum, the 16% product above is rejected.
                If produto.PercentualDescontoProduto > ConversorHelper.Round(percentualDescontoMaximo, 2) Then
                    percentualDesconto.ProdutosLiberacao.Add(produto)
                    produtosInvalidos.Add($"Produto {produto.Cod} (Desconto Produto(%): {produto.PercentualDescontoProduto})")
                End If
            Next
        End If

        ' The message names each offending product with its percentage, then the user's maximum,
        ' for the error box shown in btnOK_Click.
        If percentualDesconto.ProdutosLiberacao.Count > 0 Then
            mensagemErro.AppendLine("Erro: Valor de desconto é superior ao permitido para a senha de liberação informada.")
            mensagemErro.AppendLine(String.Join(", ", produtosInvalidos))
            mensagemErro.AppendLine($"Desconto Máximo Senha Liberação(%): {FormatHelper.Valor(percentualDescontoMaximo, 2, 2)}")

            percentualDesconto.MensagemErro = mensagemErro.ToString()
        End If

        Return percentualDesconto
    End Function

End Class
