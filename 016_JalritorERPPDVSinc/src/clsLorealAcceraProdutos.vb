''' <summary>
''' Writes pipe-delimited product catalogue files with eighteen fields per product. For each
''' Cabecalho entry, Gerar opens that entry's Arquivo on file number ff from modiLor, writes a
''' header with the partner CNPJ and file date, then one line per Produtos item and the trailer
''' "VMIC". Callers fill both lists through ADD first. Every file repeats the whole product list,
''' and Gerar always returns an empty string.
''' </summary>
Public Class clsLorealAcceraProdutos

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

	Public Class cProdutos
		Public TipoRegistro As String
		Public CNPJFornecedor As String
		Public RazaoSocial As String
		Public CodigoProduto As String
		Public DescricaoProduto As String
		Public CodGrupo As String
		Public DescricaoGrupo As String
		Public CodFamiliaGrupo As String
		Public DescFamiliaGrupo As String
		Public CodSubFamiliaDivisao As String
		Public DescSubFamiliaDivisao As String
		Public TipoCodigoBarra As String
		Public EAN As String
		Public TipoEmbalagem As String
		Public UnidadeVenda As String
		Public VolumeEmbalagem As String
		Public Status As String
		Public DataCadastro As String
	End Class
	Public Class iProdutos
		Public Itens As New ArrayList
		Public Sub ADD(cPRodutos As cProdutos)
			Itens.Add(cPRodutos)
		End Sub
	End Class
	Public Produtos As New iProdutos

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

			For Each Produto As cProdutos In Produtos.Itens
				Linha = modiLor.Formata(Produto.TipoRegistro,, "|")
				' CNPJFornecedor and EAN go through SomenteNumeros; the codes and descriptions
				' keep their text.
				Linha &= modiLor.Formata(Produto.CNPJFornecedor, True, "|")
				Linha &= modiLor.Formata(Produto.RazaoSocial,, "|")
				Linha &= modiLor.Formata(Produto.CodigoProduto,, "|")
				' Any "|" inside a description becomes a space in Formata, so free text cannot add
				' extra columns to the line.
				Linha &= modiLor.Formata(Produto.DescricaoProduto,, "|")
				Linha &= modiLor.Formata(Produto.CodGrupo,, "|")
				Linha &= modiLor.Formata(Produto.DescricaoGrupo,, "|")
				Linha &= modiLor.Formata(Produto.CodFamiliaGrupo,, "|")
				Linha &= modiLor.Formata(Produto.DescFamiliaGrupo,, "|")
				Linha &= modiLor.Formata(Produto.CodSubFamiliaDivisao,, "|")
				Linha &= modiLor.Formata(Produto.DescSubFamiliaDivisao,, "|")
				Linha &= modiLor.Formata(Produto.TipoCodigoBarra,, "|")
				Linha &= modiLor.Formata(Produto.EAN, True, "|")
				Linha &= modiLor.Formata(Produto.TipoEmbalagem,, "|")
				Linha &= modiLor.Formata(Produto.UnidadeVenda,, "|")
				' VolumeEmbalagem is not digit-filtered, so "0.5" is written as "0 5".
				Linha &= modiLor.Formata(Produto.VolumeEmbalagem,, "|")
				Linha &= modiLor.Formata(Produto.Status,, "|")
				Linha &= modiLor.Formata(Produto.DataCadastro,, "")
				modiLor.ImprimeLinha(Linha)
			Next

			PrintLine(modiLor.ff, "VMIC")

			Finally
				' Runs even when a Nothing field makes Formata throw, so file number ff is free
				' for the next Gerar call.
				FileClose(modiLor.ff)
			End Try
		Next
		Return ""
	End Function

End Class
