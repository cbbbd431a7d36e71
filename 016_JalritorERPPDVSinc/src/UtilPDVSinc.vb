''' <summary>
''' Helpers shared by the screens: the folder picker of the settings panels, and the ERP calls of
''' the types that query the ERP's database and check a contracted module.
''' </summary>
Public Module UtilPDVSinc

    ''' <summary>
    ''' ERP module codes checked with ModuloAtivoERP.
    ''' </summary>
    Public Enum ModulosERP
        Accera = 64
        Uniagro
    End Enum

    ''' <summary>
    ''' Lets the user pick a folder and writes it, ending with "\", into txt.
    ''' </summary>
    Public Sub SelecionarDiretorio(txt As TextBox)
        Using dialogo As New FolderBrowserDialog
            dialogo.SelectedPath = txt.Text
            If dialogo.ShowDialog() = DialogResult.OK Then
                txt.Text = dialogo.SelectedPath
                If Not txt.Text.EndsWith("\") Then txt.Text &= "\"
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Runs a query on the ERP database through the ERP's SOAP service (GeraTabelaWeb) and returns its rows.
    ''' </summary>
    Public Function ConsultaSQLERP(sql As String) As DataTable
        Return New MOD_Modulo().WS_AlvoLin.GeraTabelaWeb(sql)
    End Function

    ''' <summary>
    ''' Asks the ERP's SOAP service whether the module is contracted. When the ERP cannot answer, the screen is
    ''' told with a RegraDeNegocioException and stays off.
    ''' </summary>
    Public Function ModuloAtivoERP(modulo As Integer) As Boolean
        Try
            Return New MOD_Modulo().WS_AlvoLin.VerificarModuloAtivo(modulo)
        Catch ex As Exception
            Throw New Jalritor.Util.Forms.Menssagens.RegraDeNegocioException("Não foi possível verificar o módulo no ERP. " & ex.Message, ex)
        End Try
    End Function

    Public Function ModuloAtivoERP(modulo As ModulosERP) As Boolean
        Return ModuloAtivoERP(CInt(modulo))
    End Function

End Module
