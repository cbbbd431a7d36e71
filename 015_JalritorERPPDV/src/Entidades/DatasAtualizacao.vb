' Pairs a Tabela name with a Data value kept as text, not a DateTime.
Namespace Entidades
Public Class DatasAtualizacao
    Public Property Tabela As String
    Public Property Data As String

End Class
End Namespace
