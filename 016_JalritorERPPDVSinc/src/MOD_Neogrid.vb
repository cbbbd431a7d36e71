Option Compare Text

''' <summary>
''' Builds the pipe-delimited export lines: Formata prepares each field and ImprimeLinha writes a
''' finished line to the file numbered by ff.
''' </summary>
Public Class MOD_Neogrid
    Dim modi As New MOD_Modulo

#Region "Properties"

    ''' <summary>
    ''' File number that PrintLine writes to in ImprimeLinha. It must refer to an open file before
    ''' any line is printed.
    ''' </summary>
    Private _ff As Integer


    ''' <summary>
    ''' Arquivo
    ''' </summary>
    ''' <returns></returns>
    Property ff() As Integer
        Get
            Return _ff
        End Get
        Set(ByVal value As Integer)
            _ff = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Rotina que formata os dados retornados do banco,
    ''' para nao trazer problem de carater onde os dados são recebidos
    ''' </summary>
    ''' <param name="Valor">Valor a ser formatado</param>
    ''' <param name="Tamanho">Tamanho maximo do campo</param>
    ''' <param name="SomenteNumeros">Limpa todo e qq caratere do campo</param>
    ''' <param name="PrimeiraColuna">Informa se é o primeiro registro da linha</param>
    ''' <returns>Valor formatado</returns>
    ''' <remarks></remarks>
    Function Formata(Valor As String, Optional Tamanho As Integer = 254, Optional SomenteNumeros As Boolean = False, Optional PrimeiraColuna As Boolean = False) As String
        ' Pipes are removed first so a value cannot add an extra field to the line. This happens
        ' before Trim, so "AB | " becomes "AB  " and then "AB".
        Valor = Replace(Valor, "|", "")
        Valor = Trim(Valor)
        Valor = modi.TirarAcento(Valor)
        If SomenteNumeros Then
            Valor = modi.SomenteNumeros(Valor)
        End If
        ' Trimming and accent stripping happen before this cut so that spaces and replaced
        ' characters do not use up Tamanho. Shorter values pass through unchanged. For example, "
        ' 12|34 " with Tamanho 3 becomes "1234" and then "123".
        Valor = Mid(Valor, 1, Tamanho)
        ' The delimiter is added after the cut, so it does not count toward Tamanho. A non-first
        ' field can be up to Tamanho + 1 characters long, for example "|123". Only the first field
        ' of a line should pass PrimeiraColuna = True. Otherwise the line starts with an empty
        ' field.
        If Not PrimeiraColuna Then
            Valor = "|" & Valor
        End If

        Return Valor
    End Function

    Sub ImprimeLinha(Linha As String)
        ' Each field after the first already carries its leading pipe, so this closing pipe gives
        ' lines like "A|B|C|".
        Linha = Linha & "|"

        PrintLine(ff, Linha)

        Linha = ""


    End Sub

#Region "Funcoes"

    ''' <summary>
    ''' Maps an activity description to the partner's segment code. The result is a String holding
    ''' the number, for example "100", or "" when nothing matches. Atividade must not be Nothing,
    ''' because ToUpper is called on it.
    ''' </summary>
    Function RetornaSegmentoCliente(Atividade As String) As String

        ' Option Compare Text makes these Case comparisons case-insensitive. The input goes
        ' through TirarAcento (accents stripped, trimmed, "/" made a space, "&" escaped), so each
        ' Case holds a description in that form.
        Select Case modi.TirarAcento(Atividade.ToUpper)
            Case "ACADEMIAS"
                ' The integer code is converted implicitly to its decimal string for the String
                ' return type.
                Return 100 'Academias
            Case "ACESSORIOS DE MODA"
                Return 102 'Acessórios de Moda
            Case "ACOUGUE"
                Return 103 'Açougue
            Case "ADEGA DIST. DE BEBIDAS"
                Return 104 'Adega
            Case "AEROPORTO"
                Return 105 'Aeroportos
            Case "AGROPECUARIA"
                Return 106 'Agropecuária
            Case "AMBULANTE"
                Return 107 'Ambulante
            Case "ARMAZEM"
                Return 109 'Armazém
            Case "ARTESANATOS"
                Return 110 'Artesanatos
            ' The "AS –" cases are written with an en dash and the "AS -" cases with a hyphen.
            ' They are different strings and return different codes, for example 178 and 189.
            Case "AS – 1 a 5 CHECK OUTS"
                Return 178 'AS – 1 a 5 CHECK OUTS
            Case "AS – 11 a 15 CHECK OUTS"
                Return 180 'AS – 11 a 15 CHECK OUTS
            Case "AS – 15 A 20 CHECK OUTS"
                Return 181 'AS – 15 A 20 CHECK OUTS
            Case "AS – 6 a 10 CHECK OUTS"
                Return 179 'AS – 6 a 10 CHECK OUTS
            Case "AS – MAIS DE 20 CHECK OUTS"
                Return 182 'AS – MAIS DE 20 CHECK OUTS
            Case "AS – SEM QUANTIDADE DE CHECK OUT"
                Return 183 'AS – SEM QUANTIDADE DE CHECK OUT
            Case "AS - 1 CHECK-OUT"
                Return 189 '"AS - 1 CHECK-OUT"
            Case "AS - 2 CHECK-OUTS"
                Return 190 '"AS - 2 CHECK-OUTS"
            Case "AS - 3 CHECK-OUTS"
                Return 191 '"AS - 3 CHECK-OUTS"
            Case "AS - 4 CHECK-OUTS"
                Return 192 '"AS - 4 CHECK-OUTS"
            Case "AS - 5 CHECK-OUTS"
                Return 193 '"AS - 5 CHECK-OUTS"
            Case "AS - 6 CHECK-OUTS"
                Return 194 '"AS - 6 CHECK-OUTS"
            Case "AS - 7 CHECK-OUTS"
                Return 195 '"AS - 7 CHECK-OUTS"
            Case "AS - 8 CHECK-OUTS"
                Return 196 '"AS - 8 CHECK-OUTS"
            Case "AS - 9 CHECK-OUTS"
                Return 197 '"AS - 9 CHECK-OUTS"
            Case "AS - MAIS 9 CHECK-OUTS"
                Return 198 '"AS - MAIS 9 CHECK-OUTS"
            Case "ASSOCIACOES E COLONIAS"
                Return 111 '"ASSOCIACOES E COLONIAS"
            Case "ATACADO BALCAO"
                Return 199
            Case "ATACAREJO"
                Return 116 '"ATACAREJO"
            Case "ATC GRANDE PORTE"
                Return 115 '"ATC GRANDE PORTE"
            Case "ATC MEDIO PORTE"
                Return 113 '"ATC MEDIO PORTE"
            Case "ATC PEQUENO PORTE"
                Return 114 '" ATC PEQUENO PORTE"
            Case "AUTO PECAS VEICULOS"
                Return 118 'AUTO PECAS/VEICULOS
            Case "BANCAS   QUIOSQUES"
                Return 119 'BANCAS / QUIOSQUES
            Case "BAR"
                Return 120 'BAR
            Case "BAZAR"
                Return 108 'BAZAR
            Case "BICICLETARIAS"
                Return 101 'BICICLETARIAS
            Case "BOMBONIERE   DOCERIAS"
                Return 126 'BOMBONIERE / DOCERIAS
            Case "BORDADEIRA"
                Return 127 'BORDADEIRA
            Case "BOUTIQUE"
                Return 128 'BOUTIQUE
            Case "CAFETERIA"
                Return 131 'CAFETERIA
            Case "CALCADOS"
                Return 132 'CALCADOS
            Case "CANTINAS"
                Return 133 'CANTINAS
            Case "CASH &amp; CARRY"
                Return 134 '"ATACADO BAIXO – CASH & CARRY"
            Case "CHURRASCARIA"
                Return 135 'CHURRASCARIA
            Case "CHURRASCARIA"
                Return 136 'CHURRASCARIA
            Case "CLINICAS"
                Return 137 'CLINICAS
            Case "CLUBES"
                Return 138 'CLUBES
            Case "CONFECCOES"
                Return 140 'CONFECCOES
            Case "CONSUMIDOR FINAL"
                Return 141 '"ATACADO MÉDIO – BALCAO"
            Case "COOPERATIVA"
                Return 117 '"COOPERATIVA"
            Case "COPISTA"
                Return 143 'COPISTA
            Case "CORPORATIVO"
                Return 150 '"AĹTOS CONSUMIDORES"
            Case "COZINHA INDUSTRIAL"
                Return 144 'COZINHA INDUSTRIAL
            Case "DISTRIBUIDOR"
                Return 145 'DISTRIBUIDOR
            Case "E-COMMERCE"
                Return 146 '"E-COMMERCE"
            Case "ENTIDADE FILANTROPICA"
                Return 147 '"ENTIDADE FILANTROPICA"
            Case "EQUIPE VENDAS - ATACADO"
                Return 187 '"EQUIPE VENDAS - ATACADO"
            Case "EQUIPE VENDAS - VAREJO"
                Return 188 '" EQUIPE VENDAS - VAREJO"
            Case "FLORICULTURA"
                Return 153 'FLORICULTURA
            Case "FRUTEIRA"
                Return 154 'FRUTEIRA
            Case "GOVERNO – LICITACAO"
                Return 155 'GOVERNO – Licitação
            Case "GRAFICAS"
                Return 156 'GRAFICAS
            Case "HOSPITAIS"
                Return 157 'HOSPITAIS
            Case "HOTEIS MOTEIS"
                Return 158 'HOTEIS/MOTEIS
            Case "IGREJAS FUNERARIAS"
                Return 159 'IGREJAS/FUNERARIAS
            Case "INDUSTRIA"
                Return 160 'INDUSTRIA
            Case "INFORMATICA   TECNOLOGIA"
                Return 161 'INFORMATICA / TECNOLOGIA
            Case "INSTITUICAO DE ENSINO"
                Return 139 '"INSTITUICAO DE ENSINO"
            Case "INSTITUICOES FINANCEIRAS"
                Return 184 '"INSTITUICOES FINANCEIRAS"
            Case "LANCHONETES"
                Return 121 'LANCHONETES
            Case "LOCADORAS"
                Return 162 'LOCADORAS
            Case "LOJA DE ARTIGOS ESPORTIVOS"
                Return 167 'LOJA DE ARTIGOS ESPORTIVOS
            Case "LOJA DE BRINQUEDOS"
                Return 129 'LOJA DE BRINQUEDOS
            Case "LOJA DE CONVENIENCIA"
                Return 164 'LOJA DE CONVENIENCIA
            Case "LOJA DE DEPARTAMENTO"
                Return 165 'LOJA DE DEPARTAMENTO
            Case "LOJA DE MOVEIS"
                Return 166 'LOJA DE MOVEIS
            Case "LOJA INFANTIL"
                Return 163 'LOJA INFANTIL
            Case "MERCADO E MINI MERCADO"
                Return 168 'MERCADO E MINI MERCADO
            Case "MERCEARIA"
                Return 200
            Case "OTICA"
                Return 124 'OTICA
            Case "OUTROS"
                Return 169 'OUTROS
            Case "PADARIA"
                Return 170 'PADARIA
            Case "PADARIA E CONFEITARIA"
                Return 171
            Case "PAPELARIA"
                Return 123 'PAPELARIA
            Case "PASTELARIA"
                Return 172 'PASTELARIA
            Case "PEQUENOS ATCS E DISTS"
                Return 173 '"PEQUENOS ATCS (BAIXO GIRO)"
            Case "PIZZARIA"
                Return 174 'PIZZARIA
            Case "RESTAURANTE"
                Return 122 'RESTAURANTE
            Case "RODOVIARIA"
                Return 176 'RODOVIARIA
            Case "SALAO DE BELEZA"
                Return 130 'SALAO DE BELEZA
            Case "ESTUDIO FOTOGRAFICO"
                Return 125 'SALAO DE FOTOGRAFICO
            Case "EVENTOS FESTAS"
                Return 148 'SERVICOS / EVENTOS / FESTAS
            Case "EXPORTACAO"
                Return 149 'SERVICOS / EXPORTACAO
            Case "FARMACIAS E DROGARIAS"
                Return 151 'SERVICOS / FARMACIAS / DROGARIAS
            Case "FERRAGENS MAT DE CONSTRUCAO"
                Return 152 'SERVICOS / F
            Case "SERVICOS"
                Return 142 'SERVICOS / OUTROS
            Case "SORVETERIA"
                Return 177 'SORVETERIA
            Case "TABACARIA"
                Return 175 'TABACARIA
            Case "TELEVENDAS"
                Return 186 '"TELEVENDAS"
            Case "VAREJO"
                Return 112 '"VAREJO"
            ' An unknown activity gives an empty string rather than an error, so the caller
            ' receives an empty segment value.
            Case Else
                Return ""
        End Select
    End Function

#End Region

End Class
