''' <summary>
''' Writes a fixed-width expense file with one line per cNotas item, each field sized by
''' MOD_TELTENIX.Formata. Lines go first to Arquivo plus ".tmp". Only after that file is closed
''' without error is any existing Arquivo deleted and the temporary file moved onto its name.
''' Arquivo and notas must be set before Gerar is called.
''' </summary>
Public Class clsTELTENIXDespesas

    Public notas As New iNotas
    Dim modiTELTENIX As New MOD_TELTENIX
    Dim ff As Integer
    Dim Linha As String
    Public Arquivo As String
    Function Gerar() As String
        ff = FreeFile()
        ' Writing to a side file leaves the previous Arquivo untouched if building a line throws.
        FileOpen(ff, Arquivo & ".tmp", OpenMode.Output)
        Try
        modiTELTENIX.ff = ff
        For Each line As cNotas In notas.Itens
            ' The widths add up to 92 characters per line, as long as no number or date is longer
            ' than its width, because zero-padding never shortens.
            Linha = modiTELTENIX.Formata(line.CodRegistro, 2, MOD_TELTENIX.TipoCampo.Numero)
            Linha &= modiTELTENIX.Formata(line.CodEmpresa, 4, MOD_TELTENIX.TipoCampo.Numero)
            Linha &= modiTELTENIX.Formata(line.TipoColaborador, 1, MOD_TELTENIX.TipoCampo.Numero)
            Linha &= modiTELTENIX.Formata(line.CadastroColaborador, 9, MOD_TELTENIX.TipoCampo.Numero)
            ' A string IsDate accepts becomes eight ddMMyyyy characters; other text is only
            ' zero-padded to 8.
            Linha &= modiTELTENIX.Formata(line.DataPagamentoVale, 8, MOD_TELTENIX.TipoCampo.Data, "ddMMyyyy")
            Linha &= modiTELTENIX.Formata(line.vSeqVal, 2, MOD_TELTENIX.TipoCampo.Numero)
            Linha &= modiTELTENIX.Formata(line.TipoVale, 3, MOD_TELTENIX.TipoCampo.Numero)
            ' CompInicioDesconto is a string but is typed Numero, so it goes through the number
            ' path of Formata.
            Linha &= modiTELTENIX.Formata(line.CompInicioDesconto, 6, MOD_TELTENIX.TipoCampo.Numero)
            Linha &= modiTELTENIX.Formata(line.TipoDesconto, 1, MOD_TELTENIX.TipoCampo.Texto)
            Linha &= modiTELTENIX.Formata(line.QtdParcelas, 2, MOD_TELTENIX.TipoCampo.Numero)
            Linha &= modiTELTENIX.Formata(line.OrigemVale, 1, MOD_TELTENIX.TipoCampo.Texto)
            ' These Decimal fields use the Decimal overload of Formata before being zero-padded to
            ' 11.
            Linha &= modiTELTENIX.Formata(line.ValorBruto, 11, MOD_TELTENIX.TipoCampo.Numero)
            Linha &= modiTELTENIX.Formata(line.ValorIRF, 11, MOD_TELTENIX.TipoCampo.Numero)
            Linha &= modiTELTENIX.Formata(line.ValorLiquido, 11, MOD_TELTENIX.TipoCampo.Numero)
            Linha &= modiTELTENIX.Formata(line.NDoc, 15, MOD_TELTENIX.TipoCampo.Texto)
            Linha &= modiTELTENIX.Formata(line.CodTabEventos, 3, MOD_TELTENIX.TipoCampo.Numero)
            Linha &= modiTELTENIX.Formata(line.CalculouIR, 1, MOD_TELTENIX.TipoCampo.Texto)
            Linha &= modiTELTENIX.Formata(line.FormaDigitacao, 1, MOD_TELTENIX.TipoCampo.Texto)
            ' PrintLine ends each record with a line break.
            PrintLine(ff, Linha)
        Next
        Finally
            ' The file is closed before the move. If the loop throws, the exception skips the move
            ' and the .tmp file remains.
            FileClose(ff)
        End Try
        ' File.Move fails when the destination exists, so any old file is deleted first.
        If System.IO.File.Exists(Arquivo) = True Then System.IO.File.Delete(Arquivo)
        System.IO.File.Move(Arquivo & ".tmp", Arquivo)

        Return String.Empty
    End Function

    Public Class iNotas
        Public Itens As ArrayList
        Public Sub New()
            Itens = New ArrayList
        End Sub
        Sub Add(cNotas As cNotas)
            Itens.Add(cNotas)
        End Sub
    End Class

    ''' <summary>
    ''' Integer and Decimal fields reach the numeric overloads of Formata; string fields are shaped
    ''' by the TipoCampo chosen in Gerar.
    ''' </summary>
    Public Class cNotas
        Public CodRegistro As Integer
        Public CodEmpresa As Integer
        Public TipoColaborador As Integer
        Public CadastroColaborador As Integer
        Public DataPagamentoVale As String
        Public vSeqVal As Integer
        Public TipoVale As Integer
        Public CompInicioDesconto As String
        Public TipoDesconto As String
        Public QtdParcelas As Integer
        Public OrigemVale As String
        Public ValorBruto As Decimal
        Public ValorIRF As Decimal
        Public ValorLiquido As Decimal
        Public NDoc As String
        Public CodTabEventos As Integer
        Public CalculouIR As String
        Public FormaDigitacao As String

    End Class

End Class
