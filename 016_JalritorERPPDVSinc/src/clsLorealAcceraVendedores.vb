''' <summary>
''' Writes pipe-delimited seller files. For each Cabecalho entry, Gerar opens its Arquivo on
''' modiLor's file number ff. It writes a header with the partner CNPJ and file date, one line per
''' Vendedores item and the trailer "VMIZ", then closes the file in Finally. Callers fill both lists
''' through ADD before Gerar runs, and each file repeats the whole seller list.
''' </summary>
Public Class clsLorealAcceraVendedores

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

	Public Class cVendedores
		Public TipoRegistro As String
		Public CodVendedor As String
		Public NomeVendedor As String
		Public CPFCNPJVendedor As String
		Public Status As String
		Public Equipe As String
		Public Regiao As String
		Public Cargo As String
	End Class
	Public Class iVendedores
		Public Itens As New ArrayList
		Public Sub ADD(cVendedores As cVendedores)
			Itens.Add(cVendedores)
		End Sub
	End Class
	Public Vendedores As New iVendedores

	Dim modiLor As New MOD_LorealAccera

	Dim Linha As String

#End Region

	Function Gerar() As String
		For Each Cab As cCabecalho In Cabecalho.Itens
			FileOpen(modiLor.ff, Cab.Arquivo, OpenMode.Output)
			Try
			Linha = modiLor.Formata(Cab.TipoRegistro,, "|")
			Linha &= modiLor.Formata(Cab.CNPJParceiro, True, "|")
			Linha &= modiLor.Formata(Cab.DataArquivo,, "")
			modiLor.ImprimeLinha(Linha)

			For Each Vendedor As cVendedores In Vendedores.Itens
				Linha = modiLor.Formata(Vendedor.TipoRegistro,, "|")
				' CodVendedor keeps its text; only CPFCNPJVendedor is reduced to digits.
				Linha &= modiLor.Formata(Vendedor.CodVendedor,, "|")
				Linha &= modiLor.Formata(Vendedor.NomeVendedor,, "|")
				Linha &= modiLor.Formata(Vendedor.CPFCNPJVendedor, True, "|")
				Linha &= modiLor.Formata(Vendedor.Status,, "|")
				Linha &= modiLor.Formata(Vendedor.Equipe,, "|")
				Linha &= modiLor.Formata(Vendedor.Regiao,, "|")
				' Cargo is written as stored; Gerar does not pass it through RetornaCargo. As the
				' last field it takes an empty separator, so the line ends without a pipe.
				Linha &= modiLor.Formata(Vendedor.Cargo,, "")
				modiLor.ImprimeLinha(Linha)

			Next

			PrintLine(modiLor.ff, "VMIZ")

			Finally
				FileClose(modiLor.ff)
			End Try
		Next
		Return ""
	End Function

End Class
