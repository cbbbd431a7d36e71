''' <summary>
''' Writes stock records to the file at Arquivo. Callers fill Estoques through ADD, set Arquivo, and
''' then call Gerar. Gerar opens the file for output, replacing its contents, and turns each
''' cEstoques into one semicolon-separated line through MOD_Uniagro. It closes the file in Finally,
''' even on error.
''' </summary>
Public Class clsUniagroEstoques
    Dim ff As Integer
    Dim linha As String

    Public Class iEstoques
        ''' <summary>
        ''' Items are untyped. Gerar casts each one to cEstoques, so any other object fails while
        ''' the file is being written.
        ''' </summary>
        Public Itens As New ArrayList
        Public Sub ADD(cEstoques As cEstoques)
            Itens.Add(cEstoques)
        End Sub
    End Class

    Public Class cEstoques
        Public TipoEstoque As String
        Public CodigoDistribuidor As String
        Public DataReferencia As String
        Public Quantidade As Decimal
        Public Lote As String
        Public DataValidadeLote As String
        Public CodigoProduto As String
        Public Sub New()

        End Sub
    End Class

    Public Arquivo As String
    Public Estoques As New iEstoques
    Dim modUniagro As New MOD_Uniagro
    Sub Gerar()
        Try
            ' FreeFile takes an unused file number. It is handed to modUniagro so that
            ' ImprimeLinha writes to this file.
            ff = FreeFile()
            FileOpen(ff, Arquivo, OpenMode.Output)
            modUniagro.ff = ff

            For Each x As cEstoques In Estoques.Itens
                'TipoEstoque
                '=> CodigoDistribuidor
                '=> DataReferencia
                '=> Quantidade
                '=> Lote
                '=> DataValidadeLote
                '=> CodigoProduto
                linha = modUniagro.Formata(x.TipoEstoque, 2, MOD_Uniagro.TipoCampo.Texto)
                linha += modUniagro.Formata(x.CodigoDistribuidor, 18, MOD_Uniagro.TipoCampo.Numero)
                linha += modUniagro.Formata(x.DataReferencia, 10, MOD_Uniagro.TipoCampo.Data, "yyyy-MM-dd")
                ' The Decimal overload converts the quantity to text. Valor ignores the length of
                ' 24.
                linha += modUniagro.Formata(x.Quantidade, 24, MOD_Uniagro.TipoCampo.Valor)
                linha += modUniagro.Formata(x.Lote, 60, MOD_Uniagro.TipoCampo.Texto)
                linha += modUniagro.Formata(x.DataValidadeLote, 10, MOD_Uniagro.TipoCampo.Data, "yyyy-MM-dd")
                ' The empty separator ends the line without a trailing semicolon.
                linha += modUniagro.Formata(x.CodigoProduto, 60, MOD_Uniagro.TipoCampo.Texto, , String.Empty)
                modUniagro.ImprimeLinha(linha)
            Next

        Catch ex As Exception
            ' Callers receive a plain Exception that carries only the original message.
            Throw New Exception(ex.Message)
        Finally
            FileClose(ff)
        End Try
    End Sub

End Class
