Imports Jalritor.ERP.PDV

''' <summary>
''' What the program needs before formStart runs: the forms of the start build with their icon and
''' logo, and the web service proxy takes its default address from the settings.
''' </summary>
Public Class InicioProgramaTests

    <Theory>
    <InlineData("Jalritor.ERP.PDV.formStart")>
    <InlineData("Jalritor.ERP.PDV.frmLogin")>
    Public Sub FormulariosDoInicio_CarregamIconeELogo(Formulario As String)
        Terminal.Configura()
        Using Tela As Form = CType(Activator.CreateInstance(GetType(MOD_DB).Assembly.GetType(Formulario, True), True), Form)
            Assert.NotNull(Tela.Icon)
            Dim Logo = CType(Tela.Controls.Find("picLogoEvvavex", True).Single(), PictureBox)
            Assert.NotNull(Logo.Image)
        End Using
    End Sub

    <Fact>
    Public Sub ProxyDoWebService_UsaOEnderecoPadraoDasConfiguracoes()
        Dim ws As New WS_AlvoLin.WS_AlvoLin
        Assert.Equal("http://localhost/Jalritor/Jalritor.ERP/ws_alvolin.asmx", ws.Url)
    End Sub

End Class
