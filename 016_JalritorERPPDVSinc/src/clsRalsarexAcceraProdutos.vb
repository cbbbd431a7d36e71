''' <summary>
''' Writes semicolon-separated product files, one per header in Cabecalho. Each file gets its
''' header's fields on the first line, then a line for every product in Produtos, then whatever
''' MOD_RalsarexAccera.UltimaLinha adds before closing. Each field is passed to Formata with the
''' separator that follows it, and the last field of a line with an empty one. Finished lines go
''' through ImprimeLinha on the file number set in modRalsarex.ff. The same product list is repeated
''' in every header's file.
''' </summary>
Public Class clsRalsarexAcceraProdutos
    Dim modRalsarex As New MOD_RalsarexAccera
    Dim ff As Integer
    Dim Linha As String
    Public Class cCabecalho
        Public Arquivo As String
        Public TipoRegistro As String
        Public CNPJDistribuidor As String
        Public DataArquivo As String
    End Class

    ''' <summary>
    ''' Holds the headers in insertion order; each one produces a separate output file named by its
    ''' Arquivo.
    ''' </summary>
    Public Class iCabecalho
        Public Itens As New ArrayList
        Public Sub ADD(cCabecalho As cCabecalho)
            Me.Itens.Add(cCabecalho)
        End Sub
    End Class

    Public Class iProdutos
        Public Itens As New ArrayList
        Public Sub ADD(cPRodutos As cProdutos)
            Me.Itens.Add(cPRodutos)
        End Sub
    End Class

    Public Class cProdutos
        Public TipoRegistro As String
        Public CNPJFabricante As String
        Public RazaoSocial As String
        Public CodigoProduto As String
        Public DescricaoProduto As String
        Public CodGrupo As String
        Public NomeGrupo As String
        Public CodSubGrupo As String
        Public NomeSubGrupo As String
        Public CodDivisao As String
        Public NomeDivisao As String
        Public TipoCodigoBarra As String
        Public CodigoBarra As String
        Public Embalagem As String
        Public UnidadeVenda As String
        Public VolumeEmbalagem As String
        Public Status As String
        Public DataCadastro As String
    End Class

    Public Cabecalho As New iCabecalho
    Public Produtos As New iProdutos

    ''' <summary>
    ''' With no headers nothing is written, and the result is still an empty string.
    ''' </summary>
    Public Function Gerar() As String
        For Each cabec As cCabecalho In Me.Cabecalho.Itens
            ff = FreeFile()
            ' Writes straight to the final name; Output mode creates or truncates the file, so a
            ' failure midway leaves a partial file.
            FileOpen(ff, cabec.Arquivo, OpenMode.Output)
            Try
            ' Must be set before ImprimeLinha and UltimaLinha run, since neither is given a file
            ' number as a parameter.
            modRalsarex.ff = ff
            Linha = modRalsarex.Formata(cabec.TipoRegistro, ";")
            Linha &= modRalsarex.Formata(cabec.CNPJDistribuidor, ";")
            Linha &= modRalsarex.Formata(cabec.DataArquivo, "")
            modRalsarex.ImprimeLinha(Linha)
            For Each cProd As cProdutos In Me.Produtos.Itens
                Linha = modRalsarex.Formata(cProd.TipoRegistro, ";")
                Linha &= modRalsarex.Formata(cProd.CNPJFabricante, ";")
                Linha &= modRalsarex.Formata(cProd.RazaoSocial, ";")
                Linha &= modRalsarex.Formata(cProd.CodigoProduto, ";")
                Linha &= modRalsarex.Formata(cProd.DescricaoProduto, ";")
                Linha &= modRalsarex.Formata(cProd.CodGrupo, ";")
                Linha &= modRalsarex.Formata(cProd.NomeGrupo, ";")
                Linha &= modRalsarex.Formata(cProd.CodSubGrupo, ";")
                Linha &= modRalsarex.Formata(cProd.NomeSubGrupo, ";")
                Linha &= modRalsarex.Formata(cProd.CodDivisao, ";")
                Linha &= modRalsarex.Formata(cProd.NomeDivisao, ";")
                Linha &= modRalsarex.Formata(cProd.TipoCodigoBarra, ";")
                Linha &= modRalsarex.Formata(cProd.CodigoBarra, ";")
                Linha &= modRalsarex.Formata(cProd.Embalagem, ";")
                Linha &= modRalsarex.Formata(cProd.UnidadeVenda, ";")
                Linha &= modRalsarex.Formata(cProd.VolumeEmbalagem, ";")
                Linha &= modRalsarex.Formata(cProd.Status, ";")
                Linha &= modRalsarex.Formata(cProd.DataCadastro, "")
                modRalsarex.ImprimeLinha(Linha)
            Next
            ' Called once per file, after the last product and before FileClose.
            modRalsarex.UltimaLinha()
            Finally
                ' Closes each file even on error; the exception then stops the loop, so later
                ' headers get no file.
                FileClose(ff)
            End Try
        Next

        Return ""
    End Function
End Class
