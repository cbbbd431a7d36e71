' Writes semicolon-separated sales files the same way as the product writer. For each header in
' Cabecalho it writes a file with the header's type, distributor CNPJ and date range on the first
' line, then every sale in Vendas, then UltimaLinha. After all files are closed, only the last
' header's file is copied to that header's ArquivoCopia, when one is given. Option Compare Text
' makes string comparisons in this file case-insensitive.
Option Compare Text
Imports System.IO

Public Class clsRalsarexAcceraVendas
    Dim modRalsarex As New MOD_RalsarexAccera
    Dim ff As Integer
    Dim Linha As String
    Public Class cCabecalho
        Public Arquivo As String
        ''' <summary>
        ''' Backup path; only the value on the last header in the list is used.
        ''' </summary>
        Public ArquivoCopia As String
        Public TipoRegistro As String
        Public CNPJDistribuidor As String
        Public DataInicial As String
        Public DataFinal As String
    End Class

    Public Class iCabecalho
        Public Itens As New ArrayList
        Public Sub ADD(cCabecalho As cCabecalho)
            Me.Itens.Add(cCabecalho)
        End Sub
    End Class

    Public Class iVendas
        Public Itens As New ArrayList
        Public Sub ADD(cVendas As cVendas)
            Me.Itens.Add(cVendas)
        End Sub
    End Class

    Public Class cVendas
        Public TipoRegistro As String
        Public CNPJEmpresa As String
        Public CNPJFornecedor As String
        Public CodigoBarra As String
        Public Lote As String
        Public ValidadeLote As String
        Public Quantidade As String
        Public ValorLiquido As String
        Public Moeda As String
        Public NumeroDocumento As String
        Public Data As String
        Public TipoTransacao As String
        Public CFOP As String
        Public TipoPessoa As String
        Public DocumentoPessoa As String
        Public Cliente As String
        Public CEP As String
        Public Classificacao As String
        Public Vendedor As String
        Public NomeCampoLivre As String
        Public CampoLivre As String
    End Class


    Public Cabecalho As New iCabecalho
    Public Vendas As New iVendas

    Public Function Gerar() As String
        ' Both names keep the values of the last header processed, since each pass overwrites
        ' them; with no headers they stay empty and no copy is tried.
        Dim ArquivoFinal As String = ""
        Dim ArquivoBackup As String = ""
        Dim cabec As cCabecalho

        For Each cabec In Me.Cabecalho.Itens
            ArquivoFinal = cabec.Arquivo
            ArquivoBackup = cabec.ArquivoCopia
            ff = FreeFile()
            ' Opens the final name directly, creating or truncating it.
            FileOpen(ff, ArquivoFinal, OpenMode.Output)
            Try
            modRalsarex.ff = ff
            Linha = modRalsarex.Formata(cabec.TipoRegistro, ";")
            Linha &= modRalsarex.Formata(cabec.CNPJDistribuidor, ";")
            Linha &= modRalsarex.Formata(cabec.DataInicial, ";")
            ' The header line has four fields (type, CNPJ, start date and end date), and only the
            ' last is passed an empty separator.
            Linha &= modRalsarex.Formata(cabec.DataFinal, "")
            modRalsarex.ImprimeLinha(Linha)
            ' Every header's file receives the full Vendas list in insertion order.
            For Each cVend As cVendas In Me.Vendas.Itens
                Linha = modRalsarex.Formata(cVend.TipoRegistro, ";")
                Linha &= modRalsarex.Formata(cVend.CNPJEmpresa, ";")
                Linha &= modRalsarex.Formata(cVend.CNPJFornecedor, ";")
                Linha &= modRalsarex.Formata(cVend.CodigoBarra, ";")
                Linha &= modRalsarex.Formata(cVend.Lote, ";")
                Linha &= modRalsarex.Formata(cVend.ValidadeLote, ";")
                Linha &= modRalsarex.Formata(cVend.Quantidade, ";")
                Linha &= modRalsarex.Formata(cVend.ValorLiquido, ";")
                Linha &= modRalsarex.Formata(cVend.Moeda, ";")
                Linha &= modRalsarex.Formata(cVend.NumeroDocumento, ";")
                Linha &= modRalsarex.Formata(cVend.Data, ";")
                Linha &= modRalsarex.Formata(cVend.TipoTransacao, ";")
                Linha &= modRalsarex.Formata(cVend.CFOP, ";")
                Linha &= modRalsarex.Formata(cVend.TipoPessoa, ";")
                Linha &= modRalsarex.Formata(cVend.DocumentoPessoa, ";")
                Linha &= modRalsarex.Formata(cVend.Cliente, ";")
                Linha &= modRalsarex.Formata(cVend.CEP, ";")
                Linha &= modRalsarex.Formata(cVend.Classificacao, ";")
                Linha &= modRalsarex.Formata(cVend.Vendedor, ";")
                Linha &= modRalsarex.Formata(cVend.NomeCampoLivre, ";")
                Linha &= modRalsarex.Formata(cVend.CampoLivre, "")
                modRalsarex.ImprimeLinha(Linha)
            Next
            ' Appended after the sales and before the file is closed.
            modRalsarex.UltimaLinha()
            Finally
                ' An exception while writing closes the file and leaves Gerar at once, skipping
                ' later headers and the copy.
                FileClose(ff)
            End Try
        Next
        ' Any error from the backup copy is caught and discarded; the caller gets an empty string
        ' either way.
        Try
            ' With headers A then B, only B.Arquivo is copied, to B.ArquivoCopia; an empty
            ' ArquivoCopia on B skips the copy even if A has one.
            If ArquivoBackup <> "" Then
                ' Passing True overwrites an existing backup.
                File.Copy(ArquivoFinal, ArquivoBackup, True)
            End If
        Catch ex As Exception

        End Try


        ' Always empty, whether or not the copy succeeded.
        Return ""
    End Function

End Class
