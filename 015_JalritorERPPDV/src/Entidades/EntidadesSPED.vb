' Groups record classes made only of public fields, with no constructors or validation, so unset
' strings stay Nothing, numbers stay zero and dates stay Date.MinValue until a caller assigns
' them. Callers write the fields directly and read them back; the classes share no state and need
' no call order. Every class except RegistroU1 and RegistroZ4 carries a
' QuantidadeRegistrosEvidencia count beside its data, and only RegistroD3 and RegistroD4 hold
' logic, turning a stored Boolean into an "S" or "N" text.
Namespace Entidades
Public Class RegistroU1
    Public CNPJ As String
    Public InscricaoEstadual As String
    Public InscricaoMunicipal As String
    Public RazaoSocial As String
End Class

Public Class RegistroA2
    Public FormaPagamento As String
    Public DataVenda As Date
    Public Valor As Decimal
    Public TipoVenda As String
    Public QuantidadeRegistrosEvidencia As Integer
End Class

Public Class RegistroP2
    Public CNPJ As String
    Public CodProduto As String
    Public CEST As String
    Public NCM As String
    Public Descricao As String
    Public Unidade As String
    Public IAT As String
    Public IPPT As String
    Public Tributacao As String
    Public Aliquota As Decimal
    Public ValorUnitario As Decimal
    Public QuantidadeRegistrosEvidencia As Integer
End Class

Public Class RegistroE2
    Public CNPJ As String
    Public CodProduto As String
    Public CEST As String
    Public NCM As String
    Public Descricao As String
    Public Unidade As String
    Public Mensuracao As String
    Public Estoque As Decimal
    Public QuantidadeRegistrosEvidencia As Integer
End Class

Public Class RegistroD2
    Public CNPJ As String
    Public NumeroDAV As String
    Public DataInclusao As Date
    Public Titulo As String
    Public ValorTotal As Decimal
    Public NomeCliente As String
    Public DocumentoCliente As String
    Public QuantidadeRegistrosEvidencia As Integer
End Class

Public Class RegistroD3
    Public NumeroDAV As String
    Public DataInclusao As Date
    Public NumeroItem As Integer
    Public CodProduto As String
    Public Descricao As String
    Public Quantidade As Decimal
    Public Unidade As String
    Public ValorUnitario As Decimal
    Public ValorDesconto As Decimal
    Public ValorAcrescimo As Decimal
    Public ValorTotal As Decimal
    Public Tributacao As String
    Public Aliquota As Decimal
    ''' <summary>
    ''' Backing flag for Cancelado; it starts as False, so a new record reads "N" until the setter
    ''' receives "True".
    ''' </summary>
    Private _Cancelado As Boolean
    Public CasasDecimaisQuantidade As Integer
    Public CasasDecimaisValoUnitario As Integer
    Public QuantidadeRegistrosEvidencia As Integer

    ''' <summary>
    ''' The getter maps the flag to "S" or "N". The setter sets it only when the text equals "True".
    ''' Any other text clears it, including Nothing (which VB compares as an empty string), "S" and
    ''' "False". Assigning the getter's own "S" back therefore turns the flag off.
    ''' </summary>
    Public Property Cancelado As String
        Get
            Return If(_Cancelado, "S", "N")
        End Get
        Set(value As String)
            If value = "True" Then
                _Cancelado = True
            Else
                _Cancelado = False
            End If

        End Set
    End Property
End Class

Public Class RegistroD4
    Public NumeroDAV As String
    Public DataAlteracao As Date
    Public HoraAlteracao As Date
    Public CodProduto As String
    Public Descricao As String
    Public Quantidade As Decimal
    Public Unidade As String
    Public ValorUnitario As Decimal
    Public ValorDesconto As Decimal
    Public ValorAcrescimo As Decimal
    Public ValorTotal As Decimal
    Public Tributacao As String
    Public Aliquota As Decimal
    Private _Cancelado As Boolean
    Public CasasDecimaisQuantidade As Integer
    Public CasasDecimaisValoUnitario As Integer
    Public TipoAlteracao As String
    Public QuantidadeRegistrosEvidencia As Integer

    ''' <summary>
    ''' Same mapping as in RegistroD3: the getter returns "S" or "N", and only the text "True" sets
    ''' the flag, while every other value clears it.
    ''' </summary>
    Public Property Cancelado As String
        Get
            Return If(_Cancelado, "S", "N")
        End Get
        Set(value As String)
            If value = "True" Then
                _Cancelado = True
            Else
                _Cancelado = False
            End If

        End Set
    End Property
End Class

Public Class RegistroJ1
    Public CNPJ As String
    Public DataEmissao As Date
    Public ValorSubtotal As Decimal
    Public ValorDesconto As Decimal
    Public IndicadorDesconto As String
    Public ValorAcrescimo As Decimal
    Public IndicadorAcrescimo As String
    Public ValorTotalLiquido As Decimal
    Public TipoEmissao As String
    Public ChaveAcesso As String
    ''' <summary>
    ''' NumeroNF is an Integer here, while RegistroJ2 holds the same number as a Long.
    ''' </summary>
    Public NumeroNF As Integer
    Public SerieNF As String
    Public DocumentoCliente As String
    Public QuantidadeRegistrosEvidencia As Integer
End Class

Public Class RegistroJ2
    Public CNPJ As String
    Public DataEmissao As Date
    Public NumeroItem As Integer
    Public CodProdutos As String
    Public Descricao As String
    Public Quantidade As Decimal
    Public Unidade As String
    Public ValorUnitario As Decimal
    Public ValorDesconto As Decimal
    Public ValorAcrescimo As Decimal
    Public ValorTotalLiquido As Decimal
    Public CodigoTotalizador As String
    Public CasasDecimaisQuantidade As Integer
    Public CasasDecimaisValoUnitario As Integer
    ''' <summary>
    ''' Held as a Long, wider than the Integer NumeroNF of RegistroJ1, so a value above
    ''' Integer.MaxValue fits here but not there.
    ''' </summary>
    Public NumeroNF As Long
    Public SerieNF As String
    Public ChaveAcessoNF As String
    Public QuantidadeRegistrosEvidencia As Integer
End Class

Public Class RegistroZ4
    Public CNPJ As String
    Public ValorTotalMensal As Decimal
    ''' <summary>
    ''' The class does not check that DataInicial comes on or before DataFinal, so any order the
    ''' caller assigns is kept as given.
    ''' </summary>
    Public DataInicial As Date
    Public DataFinal As Date
End Class
End Namespace
