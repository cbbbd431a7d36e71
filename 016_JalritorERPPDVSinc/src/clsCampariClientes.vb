' Writes a customer list as a text file of fixed-width fields: one header line, then one line per
' customer. Each value goes through MOD_Campari.Formata with a width, a field kind and an optional
' mask. Callers fill Cabecalho, including the customers added through Cabecalho.Clientes.Add, and
' then call Gerar. Output goes first to a ".tmp" name and is renamed to Cabecalho.Arquivo only
' after every line is written and the file is closed.
Imports System.IO

Public Class clsCampariClientes
    Dim modiCam As New MOD_Campari
    ''' <summary>
    ''' File number from FreeFile, shared with the formatter through modiCam.ff while the file is
    ''' open.
    ''' </summary>
    Dim ff As Integer
    Dim Linha As String

    Public Class cCabecalho
        Public Arquivo As String
        Public TipoRegisto As String
        Public Identificador As String
        Public CNPJFornecedor As String
        Public Clientes As New iClientes
    End Class

    Public Class iClientes
        Public Itens As New ArrayList
        Public Sub Add(cClientes As cClientes)
            Me.Itens.Add(cClientes)
        End Sub
    End Class

    Public Class cClientes
        Public TipoRegistro As String
        Public CNPJAgenteDistribuicao As String
        Public IdentificacaoCliente As String
        Public RazaoSocial As String
        Public Endereco As String
        Public Bairro As String
        Public CEP As String
        Public Cidade As String
        Public Estado As String
        Public NomeResponsavel As String
        Public NumerosTelefone As String
        Public CpfCnpjCliente As String
        Public Rota As String
        Public CampoReservado As String
        Public TipoLoja As String
        Public Representatividade As String
    End Class


    Public Cabecalho As New cCabecalho
    Public Clientes As New iClientes

    Public Function Gerar() As String
        ff = FreeFile()
        ' The temp path replaces each ".txt" in Arquivo, e.g. "C:\saida\cli.txt" becomes
        ' "C:\saida\cli.tmp"; Output mode creates the file or truncates an existing one.
        FileOpen(ff, Me.Cabecalho.Arquivo.Replace(".txt", ".tmp"), OpenMode.Output)
        Try
        modiCam.ff = ff
        ' Header widths are 1, 7 and 14, adding up to 22.
        Linha = modiCam.Formata(Me.Cabecalho.TipoRegisto, 1, MOD_Campari.TipoCampo.Texto, "")
        Linha &= modiCam.Formata(Me.Cabecalho.Identificador, 7, MOD_Campari.TipoCampo.Texto, "")
        Linha &= modiCam.Formata(Me.Cabecalho.CNPJFornecedor, 14, MOD_Campari.TipoCampo.Numero, "")
        PrintLine(ff, Linha)
        ' Customers are read from Cabecalho.Clientes in insertion order; with none, the file holds
        ' only the header line.
        For Each cliente As cClientes In Me.Cabecalho.Clientes.Itens
            Linha = modiCam.Formata(cliente.TipoRegistro, 1, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(cliente.CNPJAgenteDistribuicao, 14, MOD_Campari.TipoCampo.Numero, "")
            Linha &= modiCam.Formata(cliente.IdentificacaoCliente, 18, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(cliente.RazaoSocial, 40, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(cliente.Endereco, 40, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(cliente.Bairro, 30, MOD_Campari.TipoCampo.Texto, "")
            ' CEP is the only customer field given a mask, "00000-000", in 9 positions.
            Linha &= modiCam.Formata(cliente.CEP, 9, MOD_Campari.TipoCampo.Numero, "00000-000")
            Linha &= modiCam.Formata(cliente.Cidade, 30, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(cliente.Estado, 30, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(cliente.NomeResponsavel, 20, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(cliente.NumerosTelefone, 40, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(cliente.CpfCnpjCliente, 18, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(cliente.Rota, 10, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(cliente.CampoReservado, 10, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(cliente.TipoLoja, 10, MOD_Campari.TipoCampo.Texto, "")
            ' Widths on this line add up to 326 over sixteen fields; Representatividade uses the
            ' mask "000.00" in 6 positions.
            Linha &= modiCam.Formata(cliente.Representatividade, 6, MOD_Campari.TipoCampo.Numero, "000.00")
            PrintLine(ff, Linha)
        Next
        Finally
            ' Closes the file number even if formatting or writing throws; the exception then
            ' skips the rename, so the final name is never produced from a partial file.
            FileClose(ff)
        End Try
        ' File.Move throws if a file with the final name already exists, so an earlier output must
        ' be removed first.
        File.Move(Me.Cabecalho.Arquivo.Replace(".txt", ".tmp"), Me.Cabecalho.Arquivo)
        ' The result is always empty; failures reach the caller only as exceptions.
        Return String.Empty

    End Function
End Class
