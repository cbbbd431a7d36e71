''' <summary>
''' Writes product records to the file at Arquivo. Callers fill Produtos through ADD, set Arquivo,
''' and call Gerar. Gerar overwrites the file, formats each cProdutos as one semicolon-separated
''' line through MOD_Uniagro, and closes the file in Finally.
''' </summary>
Public Class clsUniagroProdutos
    Dim ff As Integer
    Dim linha As String

    Public Class iProdutos
        Public Itens As New ArrayList
        Public Sub ADD(cProdutos As cProdutos)
            Itens.Add(cProdutos)
        End Sub
    End Class

    Public Class cProdutos
        Public Descricao As String
        Public CodigoUniAgro As String
        Public CodigoProduto As String
        Public TipoEmbalagemVenda As String
        Public VolumeEmbalagemVenda As Decimal
        Public Status As String
        Public Sub New()

        End Sub
    End Class

    Public Arquivo As String
    Public Produtos As New iProdutos
    Dim modUniagro As New MOD_Uniagro

    Sub Gerar()
        Try
            ff = FreeFile()
            FileOpen(ff, Arquivo, OpenMode.Output)
            ' ImprimeLinha writes to this file number, so it has to be set before the loop.
            modUniagro.ff = ff

            For Each x As cProdutos In Produtos.Itens
                'Descricao
                'CodigoUniAgro
                'CodigoProduto
                'TipoEmbalagemVenda
                'VolumeEmbalagemVenda
                'Status
                linha = modUniagro.Formata(x.Descricao, 60, MOD_Uniagro.TipoCampo.Texto)
                linha += modUniagro.Formata(x.CodigoUniAgro, 60, MOD_Uniagro.TipoCampo.Texto)
                linha += modUniagro.Formata(x.CodigoProduto, 60, MOD_Uniagro.TipoCampo.Texto)
                linha += modUniagro.Formata(x.TipoEmbalagemVenda, 2, MOD_Uniagro.TipoCampo.Texto)
                ' Valor ignores the length of 6, so the whole volume is written with any comma
                ' turned into a point, for example 1,5 as 1.5.
                linha += modUniagro.Formata(x.VolumeEmbalagemVenda, 6, MOD_Uniagro.TipoCampo.Valor)
                ' An empty separator keeps the last column without a trailing semicolon.
                linha += modUniagro.Formata(x.Status, 1, MOD_Uniagro.TipoCampo.Texto, , String.Empty)
                modUniagro.ImprimeLinha(linha)
            Next

        Catch ex As Exception
            ' Callers get a new Exception holding only the message.
            Throw New Exception(ex.Message)
        Finally
            FileClose(ff)
        End Try
    End Sub

End Class
