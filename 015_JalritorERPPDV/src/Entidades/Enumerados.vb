' Gathers the program's enums as nested types of one class, so they are referenced as
' Enumerados.X. Each member carries a System.ComponentModel Description attribute holding display
' text or a file name. Reading that text needs reflection over the member's field, because the
' enum value itself is only a number.
Imports System.ComponentModel

Namespace Entidades
Public Class Enumerados

    ''' <summary>
    ''' Members have no explicit values, so they are numbered from 0 in declared order, and
    ''' inserting or reordering shifts those numbers.
    ''' </summary>
    Public Enum pathArquivo
        <Description("Configuracao.xml")> Configuracao
        <Description("DatasAtualizacao.xml")> DatasAtualizacao
        <Description("VendaItem.bin")> ItemVenda
        <Description("VendaItemTemporario.bin")> ItemVendaTemporario
        <Description("VendaItemLote.bin")> ItemVendaLote
        <Description("VendaParc.bin")> ParcelasVenda
        <Description("VendaParcTemporario.bin")> ParcelasVendaTemporario
        <Description("Venda.bin")> Venda
        <Description("login.jalritor")> Login

    End Enum

    Public Enum formulario
        <Description("frmConfiguracoes")> frmConfiguracoes
        <Description("frmFechamentoCaixa")> frmFechamentoCaixa
    End Enum

    Public Enum ModeloImpressora
        ''' <summary>
        ''' Set to 0 so that a default-initialised variable of this type means no device, with the
        ''' following members taking 1, 2 and so on; ModeloBalanca does the same.
        ''' </summary>
        <Description("(Sem Impressora)")> SemImpressora = 0
        <Description("Bematech MP-20 MI")> Bematech_32
        <Description("Bematech MP-20 FI II")> Bematech_64

    End Enum

    Public Enum ModeloBalanca
        <Description("(Sem Balança)")> SemBalanca = 0
        <Description("Toledo 8217")> Toledo_8217
        <Description("Toledo Prix 3 Plus")> Toledo_Prix_3_Plus
        <Description("Urano UDC")> Urano_UDC
        <Description("Elgin DP-30 CK")> Elgin_DP_30_CK

    End Enum

    ''' <summary>
    ''' Configuracao.Rede: 0 works through the web service, 1 on the terminal's own SQL Server.
    ''' </summary>
    Public Enum TipoRede
        <Description("On-Line")> Servidor = 0
        <Description("Off-Line")> Cliente = 1
    End Enum

    ''' <summary>
    ''' CodFormasPagamento of a sale's parcels.
    ''' </summary>
    Public Enum FormasPagto
        ''' <summary>
        ''' Numbering starts at 1, so the default value 0 matches no member.
        ''' </summary>
        <Description("Dinheiro")> Dinheiro = 1
        <Description("Cheque")> Cheque = 2
        <Description("Cartão")> Cartão = 3
        <Description("Troca")> Troca = 4
        <Description("A Prazo")> aPrazo = 5
        <Description("Crédito/Adiantamento")> Credito = 6
        <Description("Outros")> Outros = 7
    End Enum

End Class
End Namespace
