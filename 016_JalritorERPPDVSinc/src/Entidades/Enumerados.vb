' Declares two nested enums. TipoSincronizador numbers the synchronizer modes and leaves 5
' undefined. pathArquivo selects which XML file Serializacao.CarregaPathArquivo resolves.
Namespace Entidades
    Public Class Enumerados
        Enum TipoSincronizador
            Vendas_PDV = 0
            Pedidos_Qion = 1
            Integracao_Neogrid = 2
            Accera = 3
            Loreal_Accera = 4
            Syngenta = 6
            Red_Bull = 7
            DOW = 8
            Integracao_Campari = 9
            DJPDV = 10
            Importacao_PreVendas = 11
            Importacao_ItensPreVenda = 12
            SigiAuryn = 13
            ECommerces = 14
            TELTENIX = 15
            Uniagro = 16
        End Enum

        Enum pathArquivo
            Configuracao = 0
            Log = 1
        End Enum
    End Class
End Namespace
