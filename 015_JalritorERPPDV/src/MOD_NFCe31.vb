' Issues an electronic consumer invoice for a pre-sale and records the outcome. GerarNFCe loads
' the invoice through CarregarDados, checks service status first when contingency setting 2
' applies, transmits, and then branches on Situacao, Ide_TipoEmissao and cStat. Depending on the
' branch it stores keys and protocols through AtualizaDadosPreVenda, cancels denied notes, runs a
' follow-up query on duplicates or sends the email. Callers get an empty string on success or text
' holding "Erro:". GerarCFe stops after loading.
Imports Evvavex.Util

Partial Public Class MOD_NFCe31

    Private modiPDV As MOD_PDV = New MOD_PDV()
    Private modiDB As MOD_DB = New MOD_DB()
    Public WS As WS_AlvoLin.WS_AlvoLin = New WS_AlvoLin.WS_AlvoLin()
    Private SQL As String
    ''' <summary>
    ''' Shared between calls and overwritten by each GerarNFCe run with the CarregarDados result.
    ''' </summary>
    Private Mensagem As String

    ''' <summary>
    ''' NFCe is passed ByRef so the loaded and transmitted state reaches the caller. When Reemprimir
    ''' is True, only the loading step runs before returning.
    ''' </summary>
    Function GerarNFCe(ByRef NFCe As Jalritor.NF_e.Entidade.NFe, CodPreVenda As Integer, Optional Reemprimir As Boolean = False, Optional ByVal EnviaEmailNFCE As Boolean = False)

        Dim dtDadosNFCe As DataTable
        ' dtDadosNFCe starts unassigned and must come back filled, because Rows(0) is read below,
        ' so at least one row is required.
        Mensagem = CarregarDados(dtDadosNFCe, NFCe, CodPreVenda, Reemprimir)
        ' Any non-empty result from VerificaErro aborts and returns the loading message unchanged.
        If modiPDV.VerificaErro(Mensagem) <> "" Then Return Mensagem

        If Reemprimir = False Then
            ' Only contingency setting 2 triggers this status query. Any cStat other than 107
            ' returns "Erro: cStat - xMotivo" before anything is sent.
            If modiPDV.RetornaZero(dtDadosNFCe.Rows(0)("NFeContingencia")) = 2 Then
                Dim objConsultaStatusNFe As New Jalritor.NF_e.ConsultaStatusServico
                Dim cStat As Integer
                Dim xMotivo As String = String.Empty
                objConsultaStatusNFe.Consultar(NFCe, RetornaCertificadoDigital(NFCe.CodEmpresas), cStat, xMotivo)
                If cStat <> 107 Then
                    Return String.Format("Erro: {0} - {1}", cStat, xMotivo)
                End If
            End If

            Dim objEnvio As New NF_e.EnvioNFCe
            ' The flag comes from the TAB_ConfiguradorGeral row whose Cod is 1.
            objEnvio._enviarSemGtinEmProdutosSemCodigoBarras = ConversorHelper.Bool(modiPDV.PegaCampo("TAB_ConfiguradorGeral", "EnviarSemGtinEmProdutosSemCodigoBarras", 1, "", "Cod"))
            objEnvio.TransmitirNFCe(NFCe, RetornaCertificadoDigital(NFCe.CodEmpresas), False)
            ' InStr returns a position, so any occurrence of "Erro:" in Motivo, not just a prefix,
            ' counts as failure.
            If InStr(NFCe.Motivo, "Erro:") > 0 Then
                ' Even after an error, Situacao 4 with emission type 9 is stored with status 2 and
                ' NFCe.Id in place of CodPreVenda, and returns success.
                If NFCe.Situacao = 4 And NFCe.Ide_TipoEmissao = 9 Then
                    AtualizaDadosPreVenda(2,
                                          NFCe.Ide_ChaveAcessoNFe,
                                          NFCe.nrLote,
                                          NFCe.Protocolo,
                                          NFCe.Id,
                                          NFCe.Ide_Ambiente,
                                          NFCe.Ide_DataHoraEmissao,
                                          NFCe.DataHoraAutorizacao,
                                          "",
                                          "")
                    Return ("")
                Else
                    Return NFCe.Motivo
                End If
            Else
                ' VB And/Or evaluate both sides. For example, contingency 2, Situacao 2 and type 9
                ' lands here rather than in the approval branch below.
                If (modiPDV.RetornaZero(dtDadosNFCe.Rows(0)("NFeContingencia")) = 2 Or NFCe.Situacao = 4) And NFCe.Ide_TipoEmissao = 9 Then
                    AtualizaDadosPreVenda(2,
                                          NFCe.Ide_ChaveAcessoNFe,
                                          NFCe.nrLote,
                                          NFCe.Protocolo,
                                          NFCe.Id,
                                          NFCe.Ide_Ambiente,
                                          NFCe.Ide_DataHoraEmissao,
                                          NFCe.DataHoraAutorizacao,
                                          "",
                                          "")
                    Return ("")
                Else
                    ' For a String, comparing with Nothing treats an empty protocol the same as a
                    ' missing one, so both skip this branch.
                    If NFCe.Situacao = 2 And NFCe.Protocolo <> Nothing And NFCe.Motivo.Contains("Erro:") = False Then
                        'NFe aprovada normalmente ou aprovada mais fora do prazo
                        If NFCe.cStat.Equals("110") Or NFCe.cStat.Equals("205") Or NFCe.cStat.Equals("301") Or NFCe.cStat.Equals("302") Or NFCe.cStat.Equals("303") Then
                            ' For cStat 110, 205, 301, 302 or 303, the key and cancel protocol are
                            ' stored, the pre-sale is cancelled and an error is returned despite
                            ' Situacao 2.
                            AtualizaDadosPreVenda(1,
                                                  NFCe.Ide_ChaveAcessoNFe,
                                                  "",
                                                  "",
                                                  CodPreVenda,
                                                  NFCe.Ide_Ambiente,
                                                  NFCe.Ide_DataHoraEmissao,
                                                  "",
                                                  NFCe.ProtocoloCancelameto,
                                                  "")

                            CancelarPreVendaDenegada(NFCe, CodPreVenda)
                            Return "Erro: Nota Fiscal Denegada: " & NFCe.cStat & " - " & NFCe.Motivo & " (Nota Fiscal foi cancelada no sistema.)"

                        Else
                            ' Stays empty unless the note carries distribution XML, which is then
                            ' passed through RetornaBranco.
                            Dim XmlDistribuicao As String = ""
                            If NFCe.XmlDistribuicao <> Nothing Then
                                XmlDistribuicao = modiPDV.RetornaBranco(NFCe.XmlDistribuicao)
                            End If

                            AtualizaDadosPreVenda(1,
                                                  NFCe.Ide_ChaveAcessoNFe,
                                                  NFCe.nrLote,
                                                  NFCe.Protocolo,
                                                  CodPreVenda,
                                                  NFCe.Ide_Ambiente,
                                                  NFCe.Ide_DataHoraEmissao,
                                                  NFCe.DataHoraAutorizacao,
                                                  "",
                                                  XmlDistribuicao)
                            ' Runs only after the approval data is stored; EnviaEmailNFCE is
                            ' handed on unchanged.
                            EnviarEmailNFCE(CodPreVenda, EnviaEmailNFCE)
                        End If
                    Else
                        ' Repeats the denied-code handling for notes that were not in Situacao 2
                        ' with a protocol.
                        If NFCe.cStat.Equals("110") Or NFCe.cStat.Equals("205") Or NFCe.cStat.Equals("301") Or NFCe.cStat.Equals("302") Or NFCe.cStat.Equals("303") Then
                            AtualizaDadosPreVenda(1,
                                                  NFCe.Ide_ChaveAcessoNFe,
                                                  "",
                                                  "",
                                                  CodPreVenda,
                                                  NFCe.Ide_Ambiente,
                                                  NFCe.Ide_DataHoraEmissao,
                                                  "",
                                                  NFCe.ProtocoloCancelameto,
                                                  "")
                            CancelarPreVendaDenegada(NFCe, CodPreVenda)
                            Return "Erro: Nota Fiscal Denegada: " & NFCe.cStat & " - " & NFCe.Motivo & " (Nota Fiscal foi cancelada no sistema.)"
                        ElseIf NFCe.Motivo.ToUpper.Contains("DUPLICIDADE") And NFCe.cStat.Equals("204") Then
                            ' Requires both cStat 204 and "DUPLICIDADE" in the upper-cased Motivo.
                            ' The query result is ignored, and execution falls through to the
                            ' empty-string return.
                            ConsultaNFCe(NFCe, CodPreVenda)
                        Else
                            ' Every remaining case ends here. The format string has two spaces
                            ' after "Erro:".
                            Return String.Format("Erro:  {0} - {1}", NFCe.cStat, NFCe.Motivo)
                        End If
                    End If
                End If
            End If
        End If

        ' Reached by reprints, normal approvals and the duplicate query path alike.
        Return ""

    End Function

    ''' <summary>
    ''' Returns only the CarregarDados message, with no transmission or pre-sale update.
    ''' </summary>
    Function GerarCFe(ByRef NFCe As Jalritor.NF_e.Entidade.NFe, CodPreVenda As Integer, Optional Reemprimir As Boolean = False) As String
        Dim dtDadosNFCe As DataTable
        Return CarregarDados(dtDadosNFCe, NFCe, CodPreVenda, Reemprimir)
    End Function

End Class
