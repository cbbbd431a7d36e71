' Maps each Enumerados.pathArquivo value to an XML file beside the executable and saves or loads
' an object or a list of T there with XmlSerializer. Each Serialize and Deserialize call first
' resolves the path through CarregaPathArquivo, then builds the serializer from the runtime type
' of the passed object, so that object must not be Nothing. Loading is skipped when the file does
' not exist, leaving the caller's value as it was.
Imports System.IO
Imports Evvavex.Serialization
Namespace Entidades
Public Class Serializacao(Of T)

#Region "Methods"

        ''' <summary>
        ''' Returns the full path as text; with no declared return type the function returns Object.
        ''' Configuracao strips "\Old_Version" from the base directory, e.g. C:\App\Old_Version\
        ''' gives C:\App\Configuracao.xml. Any value not listed yields an empty string.
        ''' </summary>
        Public Shared Function CarregaPathArquivo(ByVal path As Enumerados.pathArquivo)

            Dim pathCarregado As String = String.Empty

            Select Case path

                Case Enumerados.pathArquivo.Configuracao
                    pathCarregado = AppDomain.CurrentDomain.BaseDirectory.Replace("\Old_Version", "") & "Configuracao.xml"
                Case Enumerados.pathArquivo.DatasAtualizacao
                    pathCarregado = AppDomain.CurrentDomain.BaseDirectory & "DatasAtualizacao.xml"
                Case Enumerados.pathArquivo.ItemVenda
                    pathCarregado = AppDomain.CurrentDomain.BaseDirectory & "ItensVenda.xml"
                Case Enumerados.pathArquivo.ItemVendaTemporario
                    pathCarregado = AppDomain.CurrentDomain.BaseDirectory & "ItensVendaTemporario.xml"
                Case Enumerados.pathArquivo.ItemVendaLote
                    pathCarregado = AppDomain.CurrentDomain.BaseDirectory & "ItensVendaLote_temp.xml"
                Case Enumerados.pathArquivo.ParcelasVenda
                    pathCarregado = AppDomain.CurrentDomain.BaseDirectory & "ParcelasVenda.xml"
                Case Enumerados.pathArquivo.ParcelasVendaTemporario
                    pathCarregado = AppDomain.CurrentDomain.BaseDirectory & "ParcelasVendaTemporario.xml"
                Case Enumerados.pathArquivo.Venda
                    pathCarregado = AppDomain.CurrentDomain.BaseDirectory & "Venda.xml"

            End Select

            Return pathCarregado

        End Function

        '''<summary>
        ''' Serialize the object into an XML file
        ''' </summary>
        Public Shared Sub Serialize(ByVal obj As T, ByVal path As Enumerados.pathArquivo)

            Dim pathCarregado As String = CarregaPathArquivo(path)

            ' StreamWriter creates or truncates the file on opening, so earlier content is gone
            ' even if serialization then fails.
            Dim writer As StreamWriter = New StreamWriter(pathCarregado)

            ' obj.GetType means the serializer follows the runtime type, not T; a Nothing obj
            ' fails here after the file was already opened.
            Dim x = New System.Xml.Serialization.XmlSerializer(obj.GetType)
            x.Serialize(writer, obj)
            writer.Close()
        End Sub

        '''<summary>
        ''' Serialize the object into an XML file
        ''' </summary>
        Public Shared Sub Serialize(ByVal obj As List(Of T), ByVal path As Enumerados.pathArquivo)

            Dim pathCarregado As String = CarregaPathArquivo(path)

            Dim writer As StreamWriter = New StreamWriter(pathCarregado)

            ' For a List(Of T) the serializer type is the list itself, giving one root element
            ' that wraps every item.
            Dim x = New System.Xml.Serialization.XmlSerializer(obj.GetType)
            x.Serialize(writer, obj)
            writer.Close()

        End Sub

        '''<summary>
        ''' Deserialize you Object from an XML file
        ''' </summary>
        ''' <param name="obj">Mandatory : You ObjectType reference that will be modified</param>
        Public Shared Sub Deserialize(ByRef obj As T, ByVal path As Enumerados.pathArquivo)

            Dim pathCarregado As String = CarregaPathArquivo(path)

            If File.Exists(pathCarregado) Then

                Dim reader As StreamReader = New StreamReader(pathCarregado)


                Try
                    ' The incoming obj only supplies the type; it is replaced by the object read
                    ' from the file, and any read error propagates after the reader is closed.
                    Dim x = New System.Xml.Serialization.XmlSerializer(obj.GetType)

                    obj = x.Deserialize(reader)
                Finally
                    reader.Close()
                End Try
            End If

        End Sub

        '''<summary>
        ''' Deserialize you Object from an XML file
        ''' </summary>
        ''' <param name="obj">Mandatory : You ObjectType reference that will be modified</param>
        Public Shared Sub Deserialize(ByRef obj As List(Of T), ByVal path As Enumerados.pathArquivo)

            Dim pathCarregado As String = CarregaPathArquivo(path)

            If System.IO.File.Exists(pathCarregado) Then

                Dim reader As StreamReader = New StreamReader(pathCarregado)

                Dim x = New System.Xml.Serialization.XmlSerializer(obj.GetType)
                Try
                    obj = x.Deserialize(reader)
                    reader.Close()
                Catch ex As Exception
                    reader.Close()
                    ' An unreadable list file is kept except for ItemVenda and ParcelasVenda,
                    ' whose files are deleted so later loads find no file; obj keeps its prior
                    ' value either way.
                    If path = Enumerados.pathArquivo.ItemVenda Or path = Enumerados.pathArquivo.ParcelasVenda Then System.IO.File.Delete(pathCarregado)
                End Try
            End If

        End Sub

#End Region

End Class
End Namespace
