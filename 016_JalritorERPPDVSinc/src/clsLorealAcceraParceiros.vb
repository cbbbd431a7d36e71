''' <summary>
''' Writes pipe-delimited partner movement files with fifteen fields per line. For each Cabecalho
''' entry, Gerar opens its Arquivo on modiLor's file number ff, then writes a header with the
''' partner CNPJ and two dates, one line per Parceiros item, and the trailer "VMIU". Callers fill
''' both lists through ADD before calling Gerar. Each file receives the full Parceiros list, and
''' Gerar always returns an empty string.
''' </summary>
Public Class clsLorealAcceraParceiros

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

	Public Class cParceiros
		Public TipoRegistro As String
		Public CNPJParceiro As String
		Public TipoIdentificador As String
		Public CPFCNPJ As String
		Public CodVendedor As String
		Public EANProduto As String
		Public Quantidade As String
		Public Unidade As String
		Public ValorLiquidoTotal As String
		Public Moeda As String
		Public NumeroNF As String
		Public DataNF As String
		Public Tipo As String
		Public DataDevolucaoCancelamento As String
		Public CodProduto As String
	End Class
	Public Class iParceiros
		Public Itens As New ArrayList
		Public Sub ADD(cParceiros As cParceiros)
			Itens.Add(cParceiros)
		End Sub
	End Class
	Public Parceiros As New iParceiros

	Dim modiLor As New MOD_LorealAccera

	Dim Linha As String

#End Region

	Function Gerar() As String
		For Each Cab As cCabecalho In Cabecalho.Itens
			FileOpen(modiLor.ff, Cab.Arquivo, OpenMode.Output)
			Try
			' Linha is a class field; assigning with = rather than &= starts each line from
			' scratch.
			Linha = modiLor.Formata(Cab.TipoRegistro,, "|")
			Linha &= modiLor.Formata(Cab.CNPJParceiro, True, "|")
			Linha &= modiLor.Formata(Cab.DataInicial,, "|")
			Linha &= modiLor.Formata(Cab.DataFinal,, "")
			modiLor.ImprimeLinha(Linha)

			' Every field must be non-Nothing. Formata calls Replace on the value and would
			' throw; the Finally below still closes file number ff before the error
			' leaves this method.
			For Each Parceiro As cParceiros In Parceiros.Itens
				Linha = modiLor.Formata(Parceiro.TipoRegistro,, "|")
				Linha &= modiLor.Formata(Parceiro.CNPJParceiro, True, "|")
				Linha &= modiLor.Formata(Parceiro.TipoIdentificador,, "|")
				' CPFCNPJ, EANProduto and NumeroNF are digit-filtered, so a value like
				' "12.345/0001" keeps only its digits.
				Linha &= modiLor.Formata(Parceiro.CPFCNPJ, True, "|")
				Linha &= modiLor.Formata(Parceiro.CodVendedor,, "|")
				Linha &= modiLor.Formata(Parceiro.EANProduto, True, "|")
				Linha &= modiLor.Formata(Parceiro.Quantidade,, "|")
				Linha &= modiLor.Formata(Parceiro.Unidade,, "|")
				' This value keeps its digits but Formata turns "." into a space, so "10.50" is
				' written as "10 50".
				Linha &= modiLor.Formata(Parceiro.ValorLiquidoTotal,, "|")
				Linha &= modiLor.Formata(Parceiro.Moeda,, "|")
				Linha &= modiLor.Formata(Parceiro.NumeroNF, True, "|")
				Linha &= modiLor.Formata(Parceiro.DataNF,, "|")
				Linha &= modiLor.Formata(Parceiro.Tipo,, "|")
				Linha &= modiLor.Formata(Parceiro.DataDevolucaoCancelamento,, "|")
				' The last field gets an empty separator, so the line has no trailing pipe and its
				' trailing spaces are trimmed.
				Linha &= modiLor.Formata(Parceiro.CodProduto,, "")
				modiLor.ImprimeLinha(Linha)
			Next

			' The trailer is written directly, without Formata, after the last record.
			PrintLine(modiLor.ff, "VMIU")

			Finally
				FileClose(modiLor.ff)
			End Try
		Next
		Return ""
	End Function

End Class
