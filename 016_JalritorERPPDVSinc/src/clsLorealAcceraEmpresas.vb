''' <summary>
''' Writes pipe-delimited company files from the Cabecalho and Empresas lists, which callers fill
''' through ADD before calling Gerar. For each header entry, Gerar opens that entry's Arquivo on
''' modiLor's file number. It writes the header line, one line per company and the trailer "VMIL",
''' then closes the file in Finally. Every file gets the same full company list; only the header
''' line differs.
''' </summary>
Public Class clsLorealAcceraEmpresas

#Region "Atributos"

	Public Class cCabecalho
		Public Arquivo As String
		Public TipoRegistro As String
		Public CNPJParceiro As String
		Public DataArquivo As String
	End Class
	Public Class iCabecalho
		Public Itens As New ArrayList
		Public Sub ADD(cCabecalho As cCabecalho)
			Itens.Add(cCabecalho)
		End Sub
	End Class
	Public Cabecalho As New iCabecalho

	Public Class cEmpresas
		Public TipoRegistro As String
		Public CNPJ As String
		Public RazaoSocial As String
		Public Estado As String
		Public Cidade As String
		Public Bairro As String
		Public CEP As String
		Public Status As String
	End Class
	Public Class iEmpresas
		Public Itens As New ArrayList
		Public Sub ADD(cEmpresas As cEmpresas)
			Itens.Add(cEmpresas)
		End Sub
	End Class
	Public Empresas As New iEmpresas

	Dim modiLor As New MOD_LorealAccera

	Dim Linha As String

#End Region

	Function Gerar() As String

		For Each Cab As cCabecalho In Cabecalho.Itens
			' Output mode replaces an existing file, so two headers that name the same Arquivo
			' leave only the last one's content.
			FileOpen(modiLor.ff, Cab.Arquivo, OpenMode.Output)
			Try
			Linha = modiLor.Formata(Cab.TipoRegistro,, "|")
			Linha &= modiLor.Formata(Cab.CNPJParceiro, True, "|")
			Linha &= modiLor.Formata(Cab.DataArquivo,, "")
			modiLor.ImprimeLinha(Linha)

			For Each Empresa As cEmpresas In Empresas.Itens
				Linha = modiLor.Formata(Empresa.TipoRegistro,, "|")
				Linha &= modiLor.Formata(Empresa.CNPJ, True, "|")
				Linha &= modiLor.Formata(Empresa.RazaoSocial,, "|")
				Linha &= modiLor.Formata(Empresa.Estado,, "|")
				Linha &= modiLor.Formata(Empresa.Cidade,, "|")
				Linha &= modiLor.Formata(Empresa.Bairro,, "|")
				Linha &= modiLor.Formata(Empresa.CEP, True, "|")
				Linha &= modiLor.Formata(Empresa.Status,, "")
				modiLor.ImprimeLinha(Linha)
			Next

			PrintLine(modiLor.ff, "VMIL")

			Finally
				FileClose(modiLor.ff)
			End Try
		Next
		Return ""
	End Function

End Class
