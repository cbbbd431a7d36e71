' Reads and writes objects as XML files in the application's base directory. CarregaPathArquivo
' turns a pathArquivo value into a full file path. Each Serialize or Deserialize overload resolves
' that path first, then runs an XmlSerializer built for the object's runtime type.
Imports System.IO
Imports System.Xml.Serialization

Namespace Entidades
    Public Class Serializacao(Of T)
        Public Shared Function CarregaPathArquivo(path As Enumerados.pathArquivo)
            Dim pathArquivo As String = String.Empty
            Select Case path
                Case Enumerados.pathArquivo.Configuracao
                    ' "\Old_Version" is removed from the base directory before the file name is
                    ' added. For example, a base of C:\App\Old_Version\ yields
                    ' C:\App\Configuracao.xml.
                    pathArquivo = AppDomain.CurrentDomain.BaseDirectory.Replace("\Old_Version", "") & "Configuracao.xml"
                Case Enumerados.pathArquivo.Log
                    pathArquivo = AppDomain.CurrentDomain.BaseDirectory.Replace("\Old_Version", "") & "Log.xml"
            End Select

            Return pathArquivo
        End Function

        Public Shared Sub Serialize(obj As T, path As Enumerados.pathArquivo)
            Dim _pathArquivo As String = CarregaPathArquivo(path)
            ' StreamWriter overwrites any existing file, so each call replaces the whole stored
            ' content.
            Using stwriter As New StreamWriter(_pathArquivo)
                Dim xmlser As New XmlSerializer(obj.GetType())
                xmlser.Serialize(stwriter, obj)
            End Using
        End Sub

        Public Shared Sub Serialize(obj As List(Of T), path As Enumerados.pathArquivo)
            Dim _pathArquivo As String = CarregaPathArquivo(path)
            Using stwriter As New StreamWriter(_pathArquivo)
                Dim xmlser As New XmlSerializer(obj.GetType())
                xmlser.Serialize(stwriter, obj)
            End Using
        End Sub

        ''' <summary>
        ''' obj must be an instance, because its runtime type picks the serializer. If the file is
        ''' missing, obj is left as passed in; otherwise the ByRef argument is replaced by the
        ''' deserialized object.
        ''' </summary>
        Public Shared Sub Deserialize(ByRef obj As T, path As Enumerados.pathArquivo)
            Dim _pathArquivo As String = CarregaPathArquivo(path)
            If File.Exists(_pathArquivo) Then
                Using strreader As New StreamReader(_pathArquivo)
                    Dim xmlser As New XmlSerializer(obj.GetType())
                    obj = xmlser.Deserialize(strreader)
                End Using
            End If
        End Sub

        Public Shared Sub Deserialize(ByRef obj As List(Of T), path As Enumerados.pathArquivo)
            Dim _pathArquivo As String = CarregaPathArquivo(path)
            If File.Exists(_pathArquivo) Then
                Using strreader As New StreamReader(_pathArquivo)
                    Dim xmlser As New XmlSerializer(obj.GetType())
                    obj = xmlser.Deserialize(strreader)
                End Using
            End If
        End Sub
    End Class
End Namespace
