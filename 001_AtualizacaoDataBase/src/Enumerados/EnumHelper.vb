Imports System.Reflection

Namespace Enumerados
    ''' <summary>
    ''' Reads the Parametros of enum members (the menu enums of this library).
    ''' </summary>
    Friend NotInheritable Class EnumHelper

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Returns the Parametros Cod of the member of TipoEnum whose value equals Valor, or 0 when no
        ''' member has that value or it has no Parametros. Valor may be a member of another enum: it
        ''' is matched by its integer value.
        ''' </summary>
        Public Shared Function RetornaCodDoEnumerado(Valor As Object, TipoEnum As Type) As Integer
            Dim ValorInteiro As Long = Convert.ToInt64(Valor)

            For Each Campo As FieldInfo In TipoEnum.GetFields(BindingFlags.Public Or BindingFlags.Static)
                If Convert.ToInt64(Campo.GetValue(Nothing)) = ValorInteiro Then
                    Dim Atributo = CType(Campo.GetCustomAttributes(GetType(ParametrosAttribute), False).FirstOrDefault(), ParametrosAttribute)
                    If Atributo Is Nothing Then Return 0
                    Return Atributo.Cod
                End If
            Next

            Return 0
        End Function

    End Class
End Namespace
