Imports Jalritor.ERP.PDVSinc.WS_AlvoLin
Public Class MOD_PDV

	Private modiDB As New MOD_DB
	Private Mensagem As String
	Public WS As New WS_AlvoLin.WS_AlvoLin
	Public Sub New()
		CarregaConfiguracoes()
	End Sub

	''' <summary>
	''' Runs from the constructor. If the urlWebServiceAlvoLin key is missing, GetValue throws
	''' and the object cannot be created.
	''' </summary>
	Sub CarregaConfiguracoes()
		Dim AppSettings As New System.Configuration.AppSettingsReader
		Dim urlWebServiceAlvoLin As String = AppSettings.GetValue("urlWebServiceAlvoLin", GetType(System.String))
		WS.Url = urlWebServiceAlvoLin
		Dim Autenticacao As New Authentication
		Autenticacao.UserName = "YOUR_USERNAME"
		Autenticacao.Password = "YOUR_PASSWORD"
		WS.AuthenticationValue = Autenticacao
	End Sub

End Class
