Imports System.IO
Imports Jalritor.ERP.PDV
Imports Jalritor.ERP.PDV.Entidades

' The tests share the program folder's Configuracao.xml and the open forms, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The terminal's own settings file (Configuracao.xml beside the program), written as the README
''' shows for the local mode (Rede 1), before any MOD_PDV reads it; without it MOD_PDV asks for the
''' web service address.
''' </summary>
Friend Module Terminal

    Public Function Configura(Optional Servidor As SqlServerStub = Nothing, Optional BaseDados As String = "PDV", Optional Ajuste As Action(Of Configuracoes) = Nothing) As Configuracoes
        Dim Conf As New Configuracoes With {
            .CodEmpresas = 1, .CodTerminal = 1, .AtualizarBanco = True, .Rede = 1,
            .ServidorSQL = If(Servidor Is Nothing, "127.0.0.1,1", "127.0.0.1," & Servidor.Porta), .BaseDados = BaseDados,
            .UsuarioSQL = "sa", .SenhaSQL = "x",
            .URLWebService = "http://127.0.0.1:1/Jalritor/Jalritor.ERP/WS_AlvoLin.asmx",
            .Cor1 = "White", .Cor2 = "DeepSkyBlue", .Cor3 = "DeepSkyBlue", .Cor4 = "WindowFrame", .Cor5 = "OldLace"}
        If Ajuste IsNot Nothing Then Ajuste(Conf)
        Serializacao(Of Configuracoes).Serialize(Conf, Enumerados.pathArquivo.Configuracao)
        Return Conf
    End Function

End Module
