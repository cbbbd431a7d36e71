''' <summary>
''' Writes branch records to the file at Arquivo. Callers add cEmpresas items to Empresas, set
''' Arquivo, and call Gerar. Gerar overwrites the file and writes one semicolon-separated line per
''' item through MOD_Uniagro, with the distributor code and CEP formatted as numbers and the other
''' fields cut as text. The file is closed in Finally whether or not writing succeeds.
''' </summary>
Public Class clsUniagroFiliais
    Dim ff As Integer
    Dim linha As String


    Public Class iEmpresas
        ''' <summary>
        ''' The ArrayList is untyped. The For Each in Gerar casts every item to cEmpresas, so a
        ''' different object raises an error partway through the file.
        ''' </summary>
        Public Itens As New ArrayList
        Public Sub ADD(cEmpresas As cEmpresas)
            Itens.Add(cEmpresas)
        End Sub
    End Class

    Public Class cEmpresas
        Public CodigoDistribuidor As String
        Public RazaoSocial As String
        Public NomeFantasia As String
        Public Email As String
        Public Endereco As String
        Public Numero As String
        Public Complemento As String
        Public Bairro As String
        Public CEP As String
        Public Cidade As String
        Public Telefone As String
        Public Status As String

        Public Sub New()

        End Sub
    End Class

    Public Arquivo As String
    Public Empresas As New iEmpresas
    Dim modUniagro As New MOD_Uniagro

    Sub Gerar()
        Try
            ff = FreeFile()
            FileOpen(ff, Arquivo, OpenMode.Output)
            ' Sharing the file number lets ImprimeLinha write to the file opened here.
            modUniagro.ff = ff

            For Each x As cEmpresas In Empresas.Itens
                linha = modUniagro.Formata(x.CodigoDistribuidor, 18, MOD_Uniagro.TipoCampo.Numero)
                linha += modUniagro.Formata(x.RazaoSocial, 255, MOD_Uniagro.TipoCampo.Texto)
                linha += modUniagro.Formata(x.NomeFantasia, 255, MOD_Uniagro.TipoCampo.Texto)
                linha += modUniagro.Formata(x.Email, 255, MOD_Uniagro.TipoCampo.Texto)
                linha += modUniagro.Formata(x.Endereco, 255, MOD_Uniagro.TipoCampo.Texto)
                linha += modUniagro.Formata(x.Numero, 20, MOD_Uniagro.TipoCampo.Texto)
                linha += modUniagro.Formata(x.Complemento, 255, MOD_Uniagro.TipoCampo.Texto)
                linha += modUniagro.Formata(x.Bairro, 255, MOD_Uniagro.TipoCampo.Texto)
                ' CEP takes the Numero path, like the distributor code, instead of being kept
                ' verbatim as text.
                linha += modUniagro.Formata(x.CEP, 255, MOD_Uniagro.TipoCampo.Numero)
                linha += modUniagro.Formata(x.Cidade, 255, MOD_Uniagro.TipoCampo.Texto)
                linha += modUniagro.Formata(x.Telefone, 255, MOD_Uniagro.TipoCampo.Texto)
                ' The empty separator leaves Status as the last column with no trailing semicolon.
                linha += modUniagro.Formata(x.Status, 255, MOD_Uniagro.TipoCampo.Texto, , String.Empty)
                modUniagro.ImprimeLinha(linha)
            Next

        Catch ex As Exception
            ' Only the message survives; the original exception type is not passed on.
            Throw New Exception(ex.Message)
        Finally
            FileClose(ff)
        End Try
    End Sub

End Class
