''' <summary>
''' Shared helpers for the text exports. Formata cleans one field and appends its separator, and
''' ImprimeLinha writes a finished line to file number ff, which the caller must already have
''' opened. The two lookups turn an activity code or a job title into a short code.
''' </summary>
Public Class MOD_LorealAccera

	Dim modi As New MOD_Modulo

	''' <summary>
	''' None of the shown callers change this value, so every exporter writes through file number 1,
	''' and only one of their files can be open at a time.
	''' </summary>
	Private _ff As Integer = 1
	Public Property ff() As Integer
		Get
			Return Me._ff
		End Get
		Set(ByVal Value As Integer)
			Me._ff = Value
		End Set
	End Property

	Function Formata(Valor As String, Optional SomenteNumeros As Boolean = False, Optional Separador As String = "|") As String
		Valor = Valor.Replace("|", " ")
		Valor = Valor.Replace(".", " ")
		Valor = modi.TirarAcento(Valor)
		If SomenteNumeros Then
			Valor = modi.SomenteNumeros(Valor)
		End If
		Valor &= Separador
		' Trim runs after the separator is appended, so "AB " with "|" stays "AB |"; only leading
		' spaces are dropped, or trailing ones when Separador is empty.
		Valor = Trim(Valor)
		Return Valor
	End Function

	Sub ImprimeLinha(Linha As String)
		PrintLine(ff, Linha)
		Linha = ""
	End Sub

	Function RetornaAtividadeCliente(CodAtividade As Integer) As String
		Select Case CodAtividade
			Case 1
				Return "S1"
			Case 2
				Return "P1"
			Case Else
				' Any code other than 1 or 2 gives "N1", including 0.
				Return "N1"
		End Select
	End Function

	Function RetornaCargo(Cargo As String) As String
		' The checks run in order and the first match wins, so "SUPERVISOR VENDEDOR" gives "V".
		If Cargo.ToUpper.Contains("VENDEDOR") Then
			Return "V"
		ElseIf Cargo.ToUpper.Contains("SUPERVISOR") Then
			Return "S"
		ElseIf Cargo.ToUpper.Contains("COORDENADOR") Then
			Return "C"
		ElseIf Cargo.ToUpper.Contains("GERENTE") Then
			Return "G"
		ElseIf Cargo.ToUpper.Contains("TELEMARKETING") Then
			Return "T"
		ElseIf Cargo.ToUpper.Contains("PROMOTOR") Then
			Return "P"
		Else
			Return "O"
		End If
	End Function

End Class
