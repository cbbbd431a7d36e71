''' <summary>
''' Writes pipe-delimited stock files. For each Cabecalho entry, Gerar opens that entry's Arquivo,
''' writes a header holding the partner CNPJ and a start and end date, then one line per Estoques
''' item and the trailer "VMIG". Finally closes file number ff even if a field throws. Both lists
''' must be filled through ADD before Gerar runs, and every file repeats the whole stock list.
''' </summary>
Public Class clsLorealAcceraEstoques

#Region "Atributos"

	Public Class cCabecalho
		Public Arquivo As String
		Public TipoRegistro As String
		Public CNPJParceiro As String
		Public DataInicial As String
		Public DataFinal As String
	End Class
	Public Class iCabecalho
		Public Itens As New ArrayList
		Public Sub ADD(cCabecalho As cCabecalho)
			Itens.Add(cCabecalho)
		End Sub
	End Class
	Public Cabecalho As New iCabecalho

	Public Class cEstoques
		Public TipoRegistro As String
		Public CNPJEmpresa As String
		Public CNPJFornecedor As String
		Public EAN As String
		Public Quantidade As String
		Public TipoEstoque As String
		Public DataEstoque As String
	End Class
	Public Class iEstoques
		Public Itens As New ArrayList
		Public Sub ADD(cEstoques As cEstoques)
			Itens.Add(cEstoques)
		End Sub
	End Class
	Public Estoques As New iEstoques

	Dim modiLor As New MOD_LorealAccera

	Dim Linha As String

#End Region

	Function Gerar() As String

		For Each Cab As cCabecalho In Cabecalho.Itens
			FileOpen(modiLor.ff, Cab.Arquivo, OpenMode.Output)
			Try
			Linha = modiLor.Formata(Cab.TipoRegistro,, "|")
			Linha &= modiLor.Formata(Cab.CNPJParceiro, True, "|")
			Linha &= modiLor.Formata(Cab.DataInicial,, "|")
			Linha &= modiLor.Formata(Cab.DataFinal,, "")
			modiLor.ImprimeLinha(Linha)

			For Each Estoque As cEstoques In Estoques.Itens
				Linha = modiLor.Formata(Estoque.TipoRegistro,, "|")
				' Both CNPJs and the EAN go through SomenteNumeros; the other fields keep their
				' text.
				Linha &= modiLor.Formata(Estoque.CNPJEmpresa, True, "|")
				Linha &= modiLor.Formata(Estoque.CNPJFornecedor, True, "|")
				Linha &= modiLor.Formata(Estoque.EAN, True, "|")
				' Quantidade is not digit-filtered, but Formata still turns "." into a space, so
				' "12.5" is written as "12 5".
				Linha &= modiLor.Formata(Estoque.Quantidade,, "|")
				Linha &= modiLor.Formata(Estoque.TipoEstoque,, "|")
				Linha &= modiLor.Formata(Estoque.DataEstoque,, "")
				modiLor.ImprimeLinha(Linha)

			Next

			PrintLine(modiLor.ff, "VMIG")

			Finally
				FileClose(modiLor.ff)
			End Try

		Next

		Return ""

	End Function

End Class
