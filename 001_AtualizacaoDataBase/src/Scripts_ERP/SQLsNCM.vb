Imports System.IO
Imports AtualizacaoDataBase.My.Resources

Namespace Scripts_ERP
''' <summary>
''' Turns a semicolon-separated text table for one state into one SQL INSERT statement per distinct
''' code.
''' </summary>
Class SQLsNCM
    Public DataAtualizacao As Date = Convert.ToDateTime("23/02/2018 11:30:00")

    ''' <summary>
    ''' CodChavePrimaria is passed ByRef so the caller's key counter carries across calls: starting
    ''' at 100 with three distinct codes gives keys 101, 102 and 103, and the caller ends holding
    ''' 103.
    ''' </summary>
    Public Function CarregaSQLNCM(Estado As String, ByRef CodChavePrimaria As Integer) As List(Of String)
        Dim SQLS As New List(Of String)
        Dim SQLInsert As String = " INSERT INTO TAB_NCM (Cod, NCM, Descricao, AliquotaFederal, AliquotaFederalImportacao, AliquotaEstadual, AliquotaMunicipal, Fonte, Chave, UF, Tipo) VALUES "
        Dim VetValue() As String
        Dim Primeira As Boolean = False
        ' For an unmatched state this is an empty string, so no lines are read and an empty list
        ' is returned.
        Dim Arquivo As String = ArquivoNCM(Estado)
        ' The first line of the table is a header and is skipped.
        Primeira = True
        Dim LstValue As List(Of String) = New List(Of String)
        Dim ReadLines As StringReader = New StringReader(Arquivo) 'Criamos um objeto StringReader para ler cada linha

        Using ReadLines
            Dim Linha As String = ReadLines.ReadLine
            Do While (Linha IsNot Nothing) 'Lendo cada Valor do TXT, uma linha por vez...
                If (Not Primeira) Then
                    ' Every data line needs at least 13 fields, because index 12 is read below.
                    VetValue = Linha.Split(";"c)
                    ' Duplicates are judged by the first field alone; the first row with a code is
                    ' kept, and later rows with that code are dropped without using a key.
                    If (Not LstValue.Contains(VetValue(0))) Then 'Adicionamos o SQL, apenas se o Codigo ainda nao foi adicionado
                        CodChavePrimaria += 1
                        ' Text fields have single quotes doubled, while fields 2 and 4 to 7 go in
                        ' unquoted, so they must already be valid SQL number literals.
                        SQLS.Add(String.Format("{0} ({1}, '{2}', '{3}', {4}, {5}, {6}, {7}, '{8}', '{9}', '{10}', {11});", SQLInsert, CodChavePrimaria, VetValue(0).Replace("'", "''"), VetValue(3).Replace("'", "''"), VetValue(4), VetValue(5), VetValue(6), VetValue(7), VetValue(12).Replace("'", "''"), VetValue(10).Replace("'", "''"), Estado.Replace("'", "''"), VetValue(2)))

                        LstValue.Add(VetValue(0))
                    End If
                Else
                    Primeira = False
                End If
                Linha = ReadLines.ReadLine
            Loop
        End Using

        Return SQLS
    End Function

    ''' <summary>
    ''' Matching is case-sensitive, and any code not listed returns String.Empty.
    ''' </summary>
    Private Function ArquivoNCM(Estado As String) As String
        Select Case Estado
            Case "AL" : Return Res_NCM.TabelaIBPTaxAL19_2_A
            Case "AM" : Return Res_NCM.TabelaIBPTaxAM20_1_B
            Case "BA" : Return Res_NCM.TabelaIBPTaxBA18_1_A
            Case "DF" : Return Res_NCM.TabelaIBPTaxDF18_1_A
            Case "ES" : Return Res_NCM.TabelaIBPTaxES18_1_A
            Case "GO" : Return Res_NCM.TabelaIBPTaxGO18_1_A
            Case "MA" : Return Res_NCM.TabelaIBPTaxMA18_1_A
            Case "MG" : Return Res_NCM.TabelaIBPTaxMG18_1_A
            Case "MS" : Return Res_NCM.TabelaIBPTaxMS18_1_A
            Case "MT" : Return Res_NCM.TabelaIBPTaxMT18_1_A
            Case "PA" : Return Res_NCM.TabelaIBPTaxPA19_2_A
            Case "PB" : Return Res_NCM.TabelaIBPTaxPB18_1_A
            Case "PE" : Return Res_NCM.TabelaIBPTaxPE18_1_A
            Case "PI" : Return Res_NCM.TabelaIBPTaxPI18_1_A
            Case "PR" : Return Res_NCM.TabelaIBPTaxPR18_1_A
            Case "RJ" : Return Res_NCM.TabelaIBPTaxRJ18_1_A
            Case "RS" : Return Res_NCM.TabelaIBPTaxRS18_1_A
            Case "SC" : Return Res_NCM.TabelaIBPTaxSC18_1_A
            Case "SE" : Return Res_NCM.TabelaIBPTaxSE18_1_A
            Case "SP" : Return Res_NCM.TabelaIBPTaxSP18_1_A
            Case "TO" : Return Res_NCM.TabelaIBPTaxTO18_1_A
            Case Else : Return String.Empty
        End Select
    End Function
End Class
End Namespace
