' Builds the data for two fiscal report files by fetching each record type as JSON from a web API
' and collecting the results in a container object, which is then given to the PAF library's
' generator. Each public method fills the container with the period, the output folder and a type
' prefix, then calls one Gerar routine per record. Each routine builds a query from the company
' code and, where needed, the period and a filter, sends it with a bearer-token header, and stores
' the deserialized list in the container. The base URL, set once in the constructor, and the
' MOD_PDV instance holding the configuration are shared by every request.
Imports Jalritor.PAF.Entidades
Imports Jalritor.Util.API.Entidades
Imports Jalritor.Util.API
Imports Evvavex.Serialization.Json

Public Class MOD_PafNfce

    ''' <summary>
    ''' Supplies the configuration read by this class: web service URL, token, company code and
    ''' version.
    ''' </summary>
    Private modiPDV As New MOD_PDV
    Private url As String
    Public Sub New()
        ' Upper-casing before Replace makes the match ignore case. The whole URL ends up upper
        ' case, e.g. ".../ws_alvolin.asmx" becomes ".../API/PAF/". Without that name, "/PAF/" is
        ' appended to the unchanged upper-cased URL.
        url = modiPDV.Configuracao.URLWebService.ToUpper.Replace("WS_ALVOLIN.ASMX", "API") & "/PAF/"
    End Sub

    ''' <summary>
    ''' An empty listaProdutos makes GerarRegistroP2 and GerarRegistroE2 request all products with
    ''' an explicit timeout. A non-empty value is passed to the API as a filter.
    ''' </summary>
    Public Function GerarArquivoDoPafNfce(dataInicial As Date, dataFinal As Date, listaProdutos As String) As String


        Dim arquivo As New ArquivoPaf
        arquivo.DataInicial = dataInicial
        arquivo.DataFinal = dataFinal
        ' The folder is created here if it does not yet exist, so the generator always receives an
        ' existing path.
        arquivo.Diretorio = PegarDiretorioArquivosPafNfce()
        arquivo.Tipo = "REGISTROS_PAF_"

        GerarRegistroU1(arquivo)
        GerarRegistroA2(arquivo)
        GerarRegistroP2(arquivo, listaProdutos)
        GerarRegistroE2(arquivo, listaProdutos)
        GerarRegistroD2(arquivo)
        GerarRegistroD3(arquivo)
        GerarRegistroD4(arquivo)

        GerarRegistroJ1(arquivo)
        GerarRegistroJ2(arquivo)

        ' The Global-qualified name picks the generator class in Jalritor.PAF.PAF rather than the
        ' imported entity type ArquivoPaf. The result is the string returned by its GerarArquivo.
        Dim pafObj As New Global.Jalritor.PAF.PAF.ArquivoPAf
        Return pafObj.GerarArquivo(arquivo)
    End Function

    ''' <summary>
    ''' An empty cpfCnpj requests identified sales for every customer in the period. Any other value
    ''' adds it as a filter.
    ''' </summary>
    Public Function GerarVendasIdentificadasPeloCpfCnpj(dataInicial As Date, dataFinal As Date, cpfCnpj As String) As String

        Dim arquivo As New ArquivoVendaCNPJ
        arquivo.DataInicial = dataInicial
        arquivo.DataFinal = dataFinal
        arquivo.Diretorio = PegarDiretorioArquivosPafNfce()
        arquivo.Tipo = "VENDAS_CPF_CNPJ_"

        GerarRegistroZ1(arquivo)
        GerarRegistroZ2(arquivo)
        GerarRegistroZ3(arquivo)
        GerarRegistroZ4(arquivo, cpfCnpj)
        ' Z9 must run after Z4 because it counts the list that GerarRegistroZ4 stores.
        GerarRegistroZ9(arquivo)

        Dim pafObj As New Global.Jalritor.PAF.PAF.ArquivoVendaCNPJ
        Return pafObj.GerarArquivo(arquivo)
    End Function

    Private Function PegarDiretorioArquivosPafNfce() As String

        ' Application.StartupPath has no trailing backslash, so "C:\App" becomes
        ' "C:\App\ArquivosPaf\".
        Dim dir As String = Application.StartupPath
        dir &= "\ArquivosPaf\"

        If Not IO.Directory.Exists(dir) Then
            IO.Directory.CreateDirectory(dir)
        End If

        Return dir
    End Function

    ''' <summary>
    ''' Builds a new single-entry list on each call, so every request carries the Authorization
    ''' header "Bearer " plus the configured token.
    ''' </summary>
    Private Function PegarParameterheder() As List(Of ParameterHeader)
        Dim listaparameterheader As New List(Of ParameterHeader)

        Dim parameterheader As New ParameterHeader
        parameterheader.Name = "Authorization"
        parameterheader.Value = "Bearer " & modiPDV.Configuracao.token
        listaparameterheader.Add(parameterheader)

        Return listaparameterheader
    End Function

    ''' <summary>
    ''' Starts the query string with "?", so it must come right after the record name. Every other
    ''' parameter begins with "&amp;". A company code of 5 gives "?codempresa=5".
    ''' </summary>
    Private Function PegarPametroEmpresa() As String
        Return "?codempresa=" & modiPDV.Configuracao.CodEmpresas.ToString
    End Function

    ''' <summary>
    ''' Dates are sent as year-month-day with four, two and two digits. The two overloads differ
    ''' only in the container type, because ArquivoPaf and ArquivoVendaCNPJ are separate types.
    ''' </summary>
    Private Function PegarPametroPeriodo(ByRef arquivo As ArquivoPaf) As String
        Return "&dataInicial=" & Convert.ToDateTime(arquivo.DataInicial).ToString("yyyy-MM-dd") & "&dataFinal=" & Convert.ToDateTime(arquivo.DataFinal).ToString("yyyy-MM-dd")
    End Function

    Private Function PegarPametroPeriodo(ByRef arquivo As ArquivoVendaCNPJ) As String
        Return "&dataInicial=" & Convert.ToDateTime(arquivo.DataInicial).ToString("yyyy-MM-dd") & "&dataFinal=" & Convert.ToDateTime(arquivo.DataFinal).ToString("yyyy-MM-dd")
    End Function

    Private Sub GerarRegistroU1(ByRef arquivo As ArquivoPaf)
        ' Requests url plus "RegistroU1?codempresa=N". U1 takes no period, so the dates do not
        ' affect it.
        Dim json = New Comunicacao(url, "RegistroU1" & PegarPametroEmpresa, "").asParameterHeader(PegarParameterheder).GetAsync()
        Dim lista = JsonHelper.DeserializeObject(Of List(Of RegistroU1))(json)
        arquivo.RegistroU1 = lista
    End Sub
    Private Sub GerarRegistroA2(ByRef arquivo As ArquivoPaf)

        Dim json = New Comunicacao(url, "RegistroA2" & PegarPametroEmpresa() & PegarPametroPeriodo(arquivo), "").asParameterHeader(PegarParameterheder).GetAsync()
        Dim lista = JsonHelper.DeserializeObject(Of List(Of RegistroA2))(json)
        arquivo.RegistroA2 = lista
    End Sub

    Private Sub GerarRegistroP2(ByRef arquivo As ArquivoPaf, listaProdutos As String)

        Dim json As String

        ' Only the unfiltered request passes 6000 to asTimeOut. The filtered one uses the
        ' Comunicacao default. Price type 1 is sent in both branches, and listaProdutos is
        ' appended exactly as given.
        If (listaProdutos = "") Then
            json = New Comunicacao(url, "RegistroP2" & PegarPametroEmpresa() & "&codProdutoPrecoTipos=1", "").asParameterHeader(PegarParameterheder).asTimeOut(6000).GetAsync()
        Else
            json = New Comunicacao(url, "RegistroP2" & PegarPametroEmpresa() & "&codProdutoPrecoTipos=1" & "&listaProdutos=" & listaProdutos, "").asParameterHeader(PegarParameterheder).GetAsync()
        End If

        Dim lista = JsonHelper.DeserializeObject(Of List(Of RegistroP2))(json)
        arquivo.RegistroP2 = lista
    End Sub

    Private Sub GerarRegistroE2(ByRef arquivo As ArquivoPaf, listaProdutos As String)

        Dim json As String

        ' Same pattern as P2 but without the price type parameter.
        If (listaProdutos = "") Then
            json = New Comunicacao(url, "RegistroE2" & PegarPametroEmpresa(), "").asParameterHeader(PegarParameterheder).asTimeOut(6000).GetAsync()
        Else
            json = New Comunicacao(url, "RegistroE2" & PegarPametroEmpresa() & "&listaProdutos=" & listaProdutos, "").asParameterHeader(PegarParameterheder).GetAsync()
        End If

        Dim lista = JsonHelper.DeserializeObject(Of List(Of RegistroE2))(json)
        arquivo.RegistroE2 = lista
    End Sub

    Private Sub GerarRegistroD2(ByRef arquivo As ArquivoPaf)
        ' D2, D3, D4, J1 and J2 all use the same request shape: company code plus period. Only the
        ' record name and the target list change.
        Dim json = New Comunicacao(url, "RegistroD2" & PegarPametroEmpresa() & PegarPametroPeriodo(arquivo), "").asParameterHeader(PegarParameterheder).GetAsync()
        Dim lista = JsonHelper.DeserializeObject(Of List(Of RegistroD2))(json)
        arquivo.RegistroD2 = lista
    End Sub

    Private Sub GerarRegistroD3(ByRef arquivo As ArquivoPaf)
        Dim json = New Comunicacao(url, "RegistroD3" & PegarPametroEmpresa() & PegarPametroPeriodo(arquivo), "").asParameterHeader(PegarParameterheder).GetAsync()
        Dim lista = JsonHelper.DeserializeObject(Of List(Of RegistroD3))(json)
        arquivo.RegistroD3 = lista
    End Sub

    Private Sub GerarRegistroD4(ByRef arquivo As ArquivoPaf)
        Dim json = New Comunicacao(url, "RegistroD4" & PegarPametroEmpresa() & PegarPametroPeriodo(arquivo), "").asParameterHeader(PegarParameterheder).GetAsync()
        Dim lista = JsonHelper.DeserializeObject(Of List(Of RegistroD4))(json)
        arquivo.RegistroD4 = lista
    End Sub

    Private Sub GerarRegistroS2(ByRef arquivo As ArquivoPaf)
        Dim registro As New RegistroS2
        arquivo.RegistroS2.Add(registro)
    End Sub

    Private Sub GerarRegistroS3(ByRef arquivo As ArquivoPaf)
        Dim registro As New RegistroS3
        arquivo.RegistroS3.Add(registro)
    End Sub

    Private Sub GerarRegistroJ1(ByRef arquivo As ArquivoPaf)

        Dim json = New Comunicacao(url, "RegistroJ1" & PegarPametroEmpresa() & PegarPametroPeriodo(arquivo), "").asParameterHeader(PegarParameterheder).GetAsync()
        Dim lista = JsonHelper.DeserializeObject(Of List(Of RegistroJ1))(json)
        arquivo.RegistroJ1 = lista

    End Sub
    Private Sub GerarRegistroJ2(ByRef arquivo As ArquivoPaf)
        Dim json = New Comunicacao(url, "RegistroJ2" & PegarPametroEmpresa() & PegarPametroPeriodo(arquivo), "").asParameterHeader(PegarParameterheder).GetAsync()
        Dim lista = JsonHelper.DeserializeObject(Of List(Of RegistroJ2))(json)
        arquivo.RegistroJ2 = lista
    End Sub

    Private Sub GerarRegistroZ1(ByRef arquivo As ArquivoVendaCNPJ)
        ' Z1 calls the RegistroU1 endpoint and reuses its record type, so both files carry the
        ' same data.
        Dim json = New Comunicacao(url, "RegistroU1" & PegarPametroEmpresa, "").asParameterHeader(PegarParameterheder).GetAsync()
        Dim lista = JsonHelper.DeserializeObject(Of List(Of RegistroU1))(json)
        arquivo.RegistroZ1 = lista
    End Sub
    Private Sub GerarRegistroZ2(ByRef arquivo As ArquivoVendaCNPJ)
        ' Z2 is stored as a new object with nothing fetched or filled in.
        arquivo.RegistroZ2 = New RegistroZ2()
    End Sub

    Private Sub GerarRegistroZ3(ByRef arquivo As ArquivoVendaCNPJ)
        Dim reg As New RegistroZ3
        ' The application name is fixed text, and the version comes from the PDV configuration.
        reg.NomeAplicativo = "ERP360"
        reg.Versao = modiPDV.Configuracao.Versao

        arquivo.RegistroZ3 = reg
    End Sub

    Private Sub GerarRegistroZ4(ByRef arquivo As ArquivoVendaCNPJ, cpfCnpj As String)
        Dim json As Object
        If (cpfCnpj = "") Then
            ' The query mirrors the D and J records. The CPF/CNPJ is appended only when one was
            ' given.
            json = New Comunicacao(url, "RegistroZ4" & PegarPametroEmpresa() & PegarPametroPeriodo(arquivo), "").asParameterHeader(PegarParameterheder).GetAsync()
        Else
            json = New Comunicacao(url, "RegistroZ4" & PegarPametroEmpresa() & PegarPametroPeriodo(arquivo) & "&cpfCnpj=" & cpfCnpj, "").asParameterHeader(PegarParameterheder).GetAsync()
        End If
        Dim lista = JsonHelper.DeserializeObject(Of List(Of RegistroZ4))(json)
        arquivo.RegistroZ4 = lista
    End Sub

    Private Sub GerarRegistroZ9(ByRef arquivo As ArquivoVendaCNPJ)
        Dim registro As New RegistroZ9
        ' The Z4 list count is stored as text, so three Z4 entries give "3".
        registro.QuantidadeRegistrosZ4 = CStr(arquivo.RegistroZ4.Count)
        arquivo.RegistroZ9 = registro
    End Sub
End Class
