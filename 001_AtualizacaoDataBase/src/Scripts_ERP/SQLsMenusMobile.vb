' Builds the ordered list of SQL statements that bring the mobile menu tables in line with menu
' definitions held in code. Menu types and subtypes are read by reflection from the
' ParametrosAttribute on the fields of two enum types, while the menu entries themselves are built
' by hand in CarregaMenuMobile. CarregaQuerySQL combines all three lists. It first removes or
' re-points rows whose codes are no longer defined, then upserts types, subtypes and menus, and
' finally removes orphaned access rows. The statements are only returned, not run, and they depend
' on the caller executing them in list order.
Imports System.Reflection
Imports AtualizacaoDataBase.Entidades

Namespace Scripts_ERP
    Public Class SQLsMenusMobile
        ''' <summary>
        ''' The order of the statements matters. Rows that refer to a menu, subtype or type are
        ''' deleted or re-pointed before the rows they refer to are deleted. Types are then upserted
        ''' before subtypes, and subtypes before menus, so every code written into a reference
        ''' column already exists. All three lists must be non-empty: String.Join on an empty list
        ''' yields "not in ()", and First throws on an empty type list.
        ''' </summary>
        Friend Function CarregaQuerySQL() As List(Of String)

            Dim objMenuTipo = Me.CarregaMenuTipoMobile()
            Dim objMenuSubTipo = Me.CarregaMenuSubTipoMobile()
            Dim objMenu = Me.CarregaMenuMobile()

            Dim Sql As String

            Dim SQLs As New List(Of String)

            ' The code list comes from CarregaMenuMobile, so it reads "not in
            ' (1,2,...,10,12,...,21)". Code 11 is not defined, so any access row still pointing at
            ' menu 11 is removed here, before its menu row is deleted on the next statement.
            SQLs.Add(" Delete From TAB_UsuariosAcessosMobile Where CodMenuMobile not in (" & String.Join(",", objMenu.Select(Function(x) x.Cod)) & ") ")

            SQLs.Add(" Delete From TAB_MenuMobile Where Cod not in (" & String.Join(",", objMenu.Select(Function(x) x.Cod)) & ") ")

            ' Menus are unlinked from subtypes that are about to be deleted. This runs before the
            ' TAB_MenuMobileSubTipo delete so no menu is left pointing at a removed subtype code.
            SQLs.Add(" Update TAB_MenuMobile Set CodMenuMobileSubTipo = null Where CodMenuMobileSubTipo not in (" & String.Join(",", objMenuSubTipo.Select(Function(x) x.Cod)) & ") ")

            ' Menus whose type code is no longer defined are moved to the first element of the
            ' reflected type list rather than nulled. This keeps every menu attached to a type
            ' that survives the delete at the end of this block.
            SQLs.Add(" Update TAB_MenuMobile Set CodMenuMobileTipo = " & objMenuTipo.First.Cod & " Where CodMenuMobileTipo not in (" & String.Join(",", objMenuTipo.Select(Function(x) x.Cod)) & ") ")

            SQLs.Add(" Delete From TAB_MenuMobileSubTipo Where Cod not in (" & String.Join(",", objMenuSubTipo.Select(Function(x) x.Cod)) & ") ")
            ' Subtypes get the same fallback to the first reflected type. It must run before the
            ' type delete on the next line, which is the last of the cleanup steps because both
            ' the menu and subtype tables refer to TAB_MenuMobileTipo.
            SQLs.Add(" Update TAB_MenuMobileSubTipo Set CodMenuMobileTipo = " & objMenuTipo.First.Cod & " Where CodMenuMobileTipo not in (" & String.Join(",", objMenuTipo.Select(Function(x) x.Cod)) & ") ")
            SQLs.Add(" Delete From TAB_MenuMobileTipo Where Cod not in (" & String.Join(",", objMenuTipo.Select(Function(x) x.Cod)) & ") ")

            For Each linha In objMenuTipo
                ' Each type becomes one IF EXISTS / UPDATE / ELSE INSERT batch keyed on Cod. Codes
                ' therefore stay fixed across runs, and running the list again only rewrites
                ' Descricao and Ordem. Values are spliced directly into the text, and Ordem is
                ' written as a quoted literal here.
                Sql = " IF EXISTS (SELECT 1 FROM TAB_MenuMobileTipo WHERE Cod = " & linha.Cod & ") "
                Sql &= String.Format(" UPDATE TAB_MenuMobileTipo Set Descricao = '{0}', Ordem = '{1}' Where Cod = {2}; ", linha.Descricao, linha.Ordem, linha.Cod)
                Sql &= " ELSE "
                Sql &= String.Format(" INSERT INTO TAB_MenuMobileTipo (Cod, Descricao, Ordem) Values ({0}, '{1}', '{2}'); ", linha.Cod, linha.Descricao, linha.Ordem)

                SQLs.Add(Sql)
            Next

            For Each linha In objMenuSubTipo
                Sql = " IF EXISTS (SELECT 1 FROM TAB_MenuMobileSubTipo WHERE Cod = " & linha.Cod & ") "
                ' The subtype's MenuTipo enum value is passed through
                ' EnumHelper.RetornaCodDoEnumerado with the MenuTipoMobile enum type, and the
                ' number it returns is written unquoted as CodMenuMobileTipo. The same conversion
                ' is repeated in the INSERT branch below.
                Sql &= String.Format(" UPDATE TAB_MenuMobileSubTipo Set Descricao = '{0}', Ordem = '{1}', CodMenuMobileTipo = {2} Where Cod = {3}; ", linha.Descricao, linha.Ordem, Enumerados.EnumHelper.RetornaCodDoEnumerado(linha.MenuTipo, GetType(Enumerados.MenuTipoMobileEnum.MenuTipoMobile)), linha.Cod)
                Sql &= " ELSE "
                Sql &= String.Format(" INSERT INTO TAB_MenuMobileSubTipo (Cod, Descricao, CodMenuMobileTipo, Ordem) Values ({0}, '{1}', {2}, '{3}'); ", linha.Cod, linha.Descricao, Enumerados.EnumHelper.RetornaCodDoEnumerado(linha.MenuTipo, GetType(Enumerados.MenuTipoMobileEnum.MenuTipoMobile)), linha.Ordem)

                SQLs.Add(Sql)
            Next

            ' Kept as a string so that it can carry either a number or the bare SQL word null,
            ' which is written into the statement without quotes.
            Dim cod As String

            For Each menu In objMenu

                ' A subtype code of 0 is written as SQL null. CarregaMenuSubTipoMobile never
                ' produces a subtype row with code 0, so a 0 here would otherwise point at
                ' nothing. Menus 10, 17 and 18 use SemTipoMenuSub and go through this check.
                If Enumerados.EnumHelper.RetornaCodDoEnumerado(menu.MenuSubTipo, GetType(Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile)) = 0 Then
                    cod = "null"
                Else
                    cod = Enumerados.EnumHelper.RetornaCodDoEnumerado(menu.MenuSubTipo, GetType(Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile)).ToString
                End If

                ' Menu upsert keyed on Cod, following the same IF EXISTS pattern as the types.
                ' Unlike the type and subtype statements, Ordem is written here as an unquoted
                ' number.
                Sql = " IF EXISTS (SELECT 1 FROM TAB_MenuMobile WHERE Cod = " & menu.Cod & ") "
                ' VersaoMinima is stored verbatim as quoted text, so values such as "1.7.18" and
                ' "1.15.0" reach the column exactly as written in CarregaMenuMobile.
                Sql &= String.Format(" UPDATE TAB_MenuMobile Set CodMenuMobileTipo = {0}, Descricao = '{1}', VersaoMinima = '{2}', CodMenuMobileSubTipo = {3}, Ordem = {4} Where Cod = {5}; ", Enumerados.EnumHelper.RetornaCodDoEnumerado(menu.MenuTipo, GetType(Enumerados.MenuTipoMobileEnum.MenuTipoMobile)), menu.Descricao, menu.VersaoMinima, cod, menu.Ordem, menu.Cod)
                Sql &= " ELSE "
                Sql &= " INSERT INTO TAB_MenuMobile (Cod, CodMenuMobileTipo, Descricao, VersaoMinima, Ordem, CodMenuMobileSubTipo) "
                Sql &= String.Format(" VALUES ({0}, {1}, '{2}', '{3}', {4}, {5}) ", menu.Cod, Enumerados.EnumHelper.RetornaCodDoEnumerado(menu.MenuTipo, GetType(Enumerados.MenuTipoMobileEnum.MenuTipoMobile)), menu.Descricao, menu.VersaoMinima, menu.Ordem, cod)
                SQLs.Add(Sql)

            Next

            ' Final cleanup compares access rows against the contents of TAB_MenuMobile at that
            ' point, not against the code list. Any access row whose menu is absent from the table
            ' after the deletes and upserts is removed.
            SQLs.Add(" Delete From TAB_UsuariosAcessosMobile Where CodMenuMobile not in (Select Cod From TAB_MenuMobile) ")

            Return SQLs

        End Function

        ''' <summary>
        ''' Each public static field of the MenuTipoMobile enum becomes one type record, with Cod,
        ''' Name and Order taken from its ParametrosAttribute. Every enum member is therefore
        ''' expected to carry that attribute; atributos(0) fails with an index error on a member
        ''' without it. Every reflected entry is kept, including any whose attribute Cod is 0.
        ''' </summary>
        Private Function CarregaMenuTipoMobile() As List(Of MenuTipoMobile)
            Dim Retorno As New List(Of MenuTipoMobile)
            Dim item As MenuTipoMobile
            Dim atributos As Object

            ' ###################################################################
            ' Registro das tabelas
            ' NÃO CRIAR MENU COM O MESMO "CODIGO" EM "CLASSES REFERENTES",
            ' DEFINIR O CODIGO NO "CONTEXTO" DE CADA "REGISTRO".


            ' Menu dos menus mobile
            For Each info As FieldInfo In GetType(Enumerados.MenuTipoMobileEnum.MenuTipoMobile).GetFields(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.GetField)
                ' GetCustomAttributes returns an array, and only its first element is read. If
                ' several ParametrosAttribute instances were applied to one member, only one would
                ' be used.
                atributos = info.GetCustomAttributes(GetType(Enumerados.ParametrosAttribute), True)

                item = New MenuTipoMobile
                item.Cod = CType(atributos(0), Enumerados.ParametrosAttribute).Cod
                item.Descricao = CType(atributos(0), Enumerados.ParametrosAttribute).Name
                item.Ordem = CType(atributos(0), Enumerados.ParametrosAttribute).Order

                Retorno.Add(item)
            Next
            ' ###################################################################

            Return Retorno
        End Function

        ''' <summary>
        ''' This mirrors CarregaMenuTipoMobile for the MenuSubTipoMobile enum, with two differences.
        ''' It also copies TipoMenu, which links the subtype to its parent type. It also drops
        ''' entries whose attribute Cod is 0, so such a member never gets a row. Because 0 is then
        ''' absent from the "not in" list in CarregaQuerySQL, an existing subtype row with code 0
        ''' would be deleted.
        ''' </summary>
        Private Function CarregaMenuSubTipoMobile() As List(Of MenuSubTipoMobile)
            Dim Retorno As New List(Of MenuSubTipoMobile)
            Dim item As MenuSubTipoMobile
            Dim atributos As Object

            ' ###################################################################
            ' Registro das tabelas
            ' NÃO CRIAR MENU COM O MESMO "CODIGO" EM "CLASSES REFERENTES",
            ' DEFINIR O CODIGO NO "CONTEXTO" DE CADA "REGISTRO".

            ' Menu dos menus mobile
            For Each info As FieldInfo In GetType(Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile).GetFields(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.GetField)
                atributos = info.GetCustomAttributes(GetType(Enumerados.ParametrosAttribute), True)

                ' Filtering on Cod rather than on the enum value means a member is excluded by its
                ' attribute alone. That is also why CarregaQuerySQL turns a helper result of 0
                ' into null.
                If CType(atributos(0), Enumerados.ParametrosAttribute).Cod <> 0 Then
                    item = New MenuSubTipoMobile
                    item.Cod = CType(atributos(0), Enumerados.ParametrosAttribute).Cod
                    item.Descricao = CType(atributos(0), Enumerados.ParametrosAttribute).Name
                    item.Ordem = CType(atributos(0), Enumerados.ParametrosAttribute).Order
                    item.MenuTipo = CType(atributos(0), Enumerados.ParametrosAttribute).TipoMenu

                    Retorno.Add(item)
                End If
            Next
            ' ###################################################################

            Return Retorno
        End Function

        ''' <summary>
        ''' This hard-coded list is the full set of menus that will exist after the SQL runs. Any
        ''' code left out is deleted from TAB_MenuMobile together with its access rows. Removing an
        ''' entry here therefore revokes that menu from every user the next time the statements run,
        ''' and a new entry needs a Cod not used by any other entry. Ordem ranks entries within
        ''' their group, so entries under different subtypes can share the same value.
        ''' </summary>
        Public Function CarregaMenuMobile() As List(Of MenuMobile)

            Dim ListaMenu As New List(Of MenuMobile)
            Dim objMenu As MenuMobile

            objMenu = New MenuMobile
            ' Cod is the key used for both the upsert and the "not in" deletes, so changing it
            ' deletes the old row and its grants and inserts a new one.
            objMenu.Cod = 1
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Comercial
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Pedidos
            objMenu.ModuloMenu = New List(Of Integer) From {12}
            objMenu.Descricao = "Consulta de Pedidos"
            objMenu.VersaoMinima = "1.0.0"
            objMenu.Ordem = 1
            ListaMenu.Add(objMenu)

            objMenu = New MenuMobile
            objMenu.Cod = 2
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Comercial
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Pedidos
            objMenu.ModuloMenu = New List(Of Integer) From {12}
            objMenu.Descricao = "Novo Pedido"
            objMenu.VersaoMinima = "1.0.0"
            objMenu.Ordem = 2
            ListaMenu.Add(objMenu)

            objMenu = New MenuMobile
            objMenu.Cod = 3
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Comercial
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Precos
            objMenu.ModuloMenu = New List(Of Integer) From {12}
            objMenu.Descricao = "Saldo Flex"
            objMenu.VersaoMinima = "1.0.0"
            objMenu.Ordem = 3
            ListaMenu.Add(objMenu)

            '-------------------------------------------------------------------------------

            objMenu = New MenuMobile
            ' Same type as codes 1 to 3 but a different subtype, so Ordem starts again at 1.
            objMenu.Cod = 4
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Comercial
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Notas
            objMenu.ModuloMenu = New List(Of Integer) From {16}
            objMenu.Descricao = "Notas Fiscais"
            objMenu.VersaoMinima = "1.0.0"
            objMenu.Ordem = 1
            ListaMenu.Add(objMenu)

            objMenu = New MenuMobile
            objMenu.Cod = 5
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Financeiro
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Contas_a_Pagar_Receber
            objMenu.ModuloMenu = New List(Of Integer) From {20}
            objMenu.Descricao = "Títulos"
            objMenu.VersaoMinima = "1.0.0"
            objMenu.Ordem = 1
            ListaMenu.Add(objMenu)

            objMenu = New MenuMobile
            objMenu.Cod = 6
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Cadastros
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Cadastro_Produtos
            objMenu.ModuloMenu = New List(Of Integer) From {5}
            objMenu.Descricao = "Consulta de Produtos"
            objMenu.VersaoMinima = "1.0.0"
            objMenu.Ordem = 1
            ListaMenu.Add(objMenu)

            objMenu = New MenuMobile
            objMenu.Cod = 7
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Cadastros
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Cadastro_Clientes
            objMenu.ModuloMenu = New List(Of Integer) From {5}
            objMenu.Descricao = "Consulta de Clientes"
            objMenu.VersaoMinima = "1.0.0"
            objMenu.Ordem = 1
            ListaMenu.Add(objMenu)


            '-------------------------------------------------------------------------------

            objMenu = New MenuMobile
            objMenu.Cod = 8
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Comercial
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Visitas
            objMenu.ModuloMenu = New List(Of Integer) From {91}
            objMenu.Descricao = "Consulta de Visitas"
            objMenu.VersaoMinima = "1.1.0"
            objMenu.Ordem = 1
            ListaMenu.Add(objMenu)

            objMenu = New MenuMobile
            objMenu.Cod = 9
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Comercial
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Visitas
            objMenu.ModuloMenu = New List(Of Integer) From {91}
            objMenu.Descricao = "Nova Visita"
            objMenu.VersaoMinima = "1.1.0"
            objMenu.Ordem = 2
            ListaMenu.Add(objMenu)

            '-------------------------------------------------------------------------------

            objMenu = New MenuMobile
            ' SemTipoMenuSub is used for menus that sit directly under a type. Whether
            ' CarregaQuerySQL stores null for them depends on what the helper returns for this
            ' member.
            objMenu.Cod = 10
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Gerencial
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.SemTipoMenuSub
            objMenu.ModuloMenu = New List(Of Integer) From {90}
            objMenu.Descricao = "Indicadores"
            objMenu.VersaoMinima = "1.5.0"
            objMenu.Ordem = 1
            ListaMenu.Add(objMenu)

            '-------------------------------------------------------------------------------

            objMenu = New MenuMobile
            ' The codes skip 11. Any menu 11 already in the database, together with its access
            ' rows, is removed by the deletes in CarregaQuerySQL.
            objMenu.Cod = 12
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Cadastros
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Cadastro_Clientes
            objMenu.ModuloMenu = New List(Of Integer) From {5}
            objMenu.Descricao = "Cadastro de Clientes"
            objMenu.VersaoMinima = "1.7.0"
            objMenu.Ordem = 2
            ListaMenu.Add(objMenu)


            '-------------------------------------------------------------------------------

            objMenu = New MenuMobile
            objMenu.Cod = 13
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Sementes
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Rastreabilidade
            ' ModuloMenu can hold more than one number; these four entries carry two.
            objMenu.ModuloMenu = New List(Of Integer) From {102, 116}
            objMenu.Descricao = "Consulta de Visitas Técnicas"
            objMenu.VersaoMinima = "1.8.0"
            objMenu.Ordem = 3
            ListaMenu.Add(objMenu)

            objMenu = New MenuMobile
            objMenu.Cod = 14
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Sementes
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Rastreabilidade
            objMenu.ModuloMenu = New List(Of Integer) From {102, 116}
            objMenu.Descricao = "Nova Visita Técnica"
            objMenu.VersaoMinima = "1.8.0"
            objMenu.Ordem = 4
            ListaMenu.Add(objMenu)

            objMenu = New MenuMobile
            objMenu.Cod = 15
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Sementes
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Rastreabilidade
            objMenu.ModuloMenu = New List(Of Integer) From {102, 116}
            objMenu.Descricao = "Consulta de Laudos de Vistoria"
            objMenu.VersaoMinima = "1.8.0"
            objMenu.Ordem = 1
            ListaMenu.Add(objMenu)

            objMenu = New MenuMobile
            objMenu.Cod = 16
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Sementes
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Rastreabilidade
            objMenu.ModuloMenu = New List(Of Integer) From {102, 116}
            objMenu.Descricao = "Novo Laudo de Vistoria"
            objMenu.VersaoMinima = "1.8.0"
            objMenu.Ordem = 2
            ListaMenu.Add(objMenu)

            '-------------------------------------------------------------------------------

            objMenu = New MenuMobile
            objMenu.Cod = 17
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Calendario
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.SemTipoMenuSub
            objMenu.ModuloMenu = New List(Of Integer) From {4}
            objMenu.Descricao = "Calendário"
            ' VersaoMinima keeps its third part as written ("1.7.18"), with no normalization.
            objMenu.VersaoMinima = "1.7.18"
            objMenu.Ordem = 1
            ListaMenu.Add(objMenu)

            '-------------------------------------------------------------------------------

            objMenu = New MenuMobile
            objMenu.Cod = 18
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Comercial
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.SemTipoMenuSub
            ' The two numbers are listed in this order, 16 then 11, unlike the single-value lists
            ' above.
            objMenu.ModuloMenu = New List(Of Integer) From {16, 11}
            objMenu.Descricao = "PDV Mobile"
            objMenu.VersaoMinima = "1.9.0"
            objMenu.Ordem = 1
            ListaMenu.Add(objMenu)

            '-------------------------------------------------------------------------------

            objMenu = New MenuMobile
            objMenu.Cod = 19
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Comercial
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Visitas
            objMenu.ModuloMenu = New List(Of Integer) From {91}
            objMenu.Descricao = "Rastreamento"
            objMenu.VersaoMinima = "1.9.15"
            objMenu.Ordem = 3
            ListaMenu.Add(objMenu)

            '-------------------------------------------------------------------------------

            objMenu = New MenuMobile
            objMenu.Cod = 20
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Estoques
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Contagem
            objMenu.ModuloMenu = New List(Of Integer) From {6}
            objMenu.Descricao = "Nova Contagem"
            objMenu.VersaoMinima = "1.15.0"
            objMenu.Ordem = 1
            ListaMenu.Add(objMenu)

            objMenu = New MenuMobile
            ' The last entry in the list. Cod 21 is the highest code, and it also closes the "not
            ' in" list built in CarregaQuerySQL.
            objMenu.Cod = 21
            objMenu.MenuTipo = Enumerados.MenuTipoMobileEnum.MenuTipoMobile.Estoques
            objMenu.MenuSubTipo = Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile.Contagem
            objMenu.ModuloMenu = New List(Of Integer) From {6}
            objMenu.Descricao = "Consulta Contagem"
            objMenu.VersaoMinima = "1.15.0"
            objMenu.Ordem = 2
            ListaMenu.Add(objMenu)

            '-------------------------------------------------------------------------------

            Return ListaMenu
        End Function
    End Class
End Namespace
