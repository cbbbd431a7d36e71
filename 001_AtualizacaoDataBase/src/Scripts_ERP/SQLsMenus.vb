' Builds the ordered list of SQL statements that syncs the menu tables with the menu types,
' subtypes and menus defined in code. Types and subtypes are read by reflection from the
' ParametrosAttribute on each enum member, and menus come from CarregaMenu. CarregaQuerySQL first
' prunes rows whose codes are no longer defined, working from dependent tables inward. It then
' upserts types, subtypes and menus in that order, so each insert finds the codes it references.
' The statements depend on running in list order.
Imports System.Reflection
Imports AtualizacaoDataBase.Enumerados

Namespace Scripts_ERP
    Partial Public Class SQLsMenus

        ''' <summary>
        ''' Returns one statement per list entry. Each upsert is a single IF EXISTS ... UPDATE ...
        ''' ELSE INSERT batch in SQL Server syntax. Values are formatted straight into the text:
        ''' text columns are wrapped in single quotes and booleans are written as 1 or 0.
        ''' </summary>
        Friend Function CarregaQuerySQL() As List(Of String)
            Dim Menus As List(Of Entidades.MenuTipo) = CarregaMenuTipo()
            Dim MenusSubTipos As List(Of Entidades.MenuSubTipo) = CarregaMenuSubTipo()
            Dim Modulos As List(Of Entidades.Menu) = CarregaMenu()

            Dim sql As String
            Dim Scripts As New List(Of String)

            ' Rows that point at a menu code are deleted before the menu rows themselves. Codes of
            ' 1000000 and above are outside the code-defined set, so these deletes leave them
            ' alone. An empty menu list is written as code 0, which no menu has.
            Scripts.Add(" Delete From TAB_UsuariosMenu Where CodMenu not in (" & String.Join(",", Modulos.Select(Function(x) x.Cod).DefaultIfEmpty()) & ") and CodMenu < 1000000 ")
            Scripts.Add(" Delete From TAB_UsuariosAcessos Where CodMenu not in (" & String.Join(",", Modulos.Select(Function(x) x.Cod).DefaultIfEmpty()) & ") and CodMenu < 1000000 ")
            Scripts.Add(" Delete From TAB_Acessos Where CodMenu not in (" & String.Join(",", Modulos.Select(Function(x) x.Cod).DefaultIfEmpty()) & ") and CodMenu < 1000000 ")

            Scripts.Add(" Delete From TAB_Menu Where Cod not in (" & String.Join(",", Modulos.Select(Function(x) x.Cod).DefaultIfEmpty()) & ") and Cod < 1000000 ")

            ' Menus whose subtype is about to be deleted are detached first by setting their
            ' subtype to null. The following subtype delete then leaves no menu pointing at a
            ' removed code.
            Scripts.Add(" Update TAB_Menu Set CodMenuSubTipo = null Where CodMenuSubTipo not in (" & String.Join(",", MenusSubTipos.Select(Function(x) x.Cod)) & ") ")

            Scripts.Add(" Delete From TAB_MenuSubTipo Where Cod not in (" & String.Join(",", MenusSubTipos.Select(Function(x) x.Cod)) & ") ")
            ' Subtypes whose type is going away are moved to the first type defined in code before
            ' the type delete runs. Menus.First needs at least one menu type member, or this line
            ' throws.
            Scripts.Add(" Update TAB_MenuSubTipo Set CodMenuTipo = " & Menus.First.Cod & " Where CodMenuTipo not in (" & String.Join(",", Menus.Select(Function(x) x.Cod)) & ") ")
            Scripts.Add(" Delete From TAB_MenuTipo Where Cod not in (" & String.Join(",", Menus.Select(Function(x) x.Cod)) & ") ")

            For Each item In Menus
                sql = " IF EXISTS (SELECT 1 FROM TAB_MenuTipo WHERE Cod = " & item.Cod & ") "
                sql &= String.Format(" UPDATE TAB_MenuTipo Set Descricao = '{0}', Ordem = {1}, Ativo = {2}, Icone = '{3}', Cor = '{4}' Where Cod = {5}; ", item.Descricao, item.Ordem, IIf(item.Ativo, 1, 0), item.Icone, item.Cor, item.Cod)
                sql &= " ELSE "
                sql &= String.Format(" INSERT INTO TAB_MenuTipo (Cod, Descricao, Ordem, Ativo, Icone, Cor) Values ({0}, '{1}', {2}, {3}, '{4}', '{5}'); ", item.Cod, item.Descricao, item.Ordem, IIf(item.Ativo, 1, 0), item.Icone, item.Cor)
                Scripts.Add(sql)
            Next

            For Each item In MenusSubTipos
                sql = " IF EXISTS (SELECT 1 FROM TAB_MenuSubTipo WHERE Cod = " & item.Cod & ") "
                ' The entity holds the subtype's type as a MenuTipo enum value, not as a number.
                ' The code is derived from it through EnumHelper, the same lookup used for menus
                ' below.
                sql &= String.Format(" UPDATE TAB_MenuSubTipo Set Descricao = '{0}', Ordem = {1}, Ativo = {2}, CodMenuTipo = {3}, Icone = '{4}' Where Cod = {5}; ", item.Descricao, item.Ordem, IIf(item.Ativo, 1, 0), Enumerados.EnumHelper.RetornaCodDoEnumerado(item.MenuTipo, GetType(Enumerados.MenuTipoEnum.MenuTipo)), item.Icone, item.Cod)
                sql &= " ELSE "
                sql &= String.Format(" INSERT INTO TAB_MenuSubTipo (Cod, Descricao, Ordem, Ativo, CodMenuTipo, Icone) VALUES ({0}, '{1}', {2}, {3}, {4}, '{5}');", item.Cod, item.Descricao, item.Ordem, IIf(item.Ativo, 1, 0), Enumerados.EnumHelper.RetornaCodDoEnumerado(item.MenuTipo, GetType(Enumerados.MenuTipoEnum.MenuTipo)), item.Icone)
                Scripts.Add(sql)
            Next

            Dim SubMenu As String
            For Each item In Modulos
                ' A subtype code of 0 means no subtype and is written as the bare SQL keyword
                ' null. Code 7, for example, becomes the text 7. Both forms go unquoted into the
                ' statements below.
                If Enumerados.EnumHelper.RetornaCodDoEnumerado(item.MenuSubTipo, GetType(Enumerados.MenuSubTipoEnum.MenuSubTipo)) = 0 Then
                    SubMenu = "null"
                Else
                    SubMenu = Enumerados.EnumHelper.RetornaCodDoEnumerado(item.MenuSubTipo, GetType(Enumerados.MenuSubTipoEnum.MenuSubTipo)).ToString
                End If
                sql = " IF EXISTS (SELECT 1 FROM TAB_Menu WHERE Cod = " & item.Cod & ") "
                sql &= String.Format(" UPDATE TAB_Menu Set CodMenuTipo = {0}, CodMenuSubTipo = {1}, Descricao = '{2}', PaginaChamar = '{3}', ToolTipTop = '{4}', Ativo = {5}, Visivel = {6}, Ordem = {7}, Icone = '{8}', CodMenuSelecionar = {9}, Imagem = '{10}', Mosaico = {11} Where Cod = {12}; ", Enumerados.EnumHelper.RetornaCodDoEnumerado(item.MenuTipo, GetType(Enumerados.MenuTipoEnum.MenuTipo)), SubMenu, item.Descricao, item.PaginaChamar, item.ToolTipTop, IIf(item.Ativo, 1, 0), IIf(item.Visivel, 1, 0), item.Ordem, item.Icone, item.CodMenuSelecionar, item.Imagem, IIf(item.Mosaico, 1, 0), item.Cod)
                sql &= " ELSE "
                sql &= " INSERT INTO TAB_Menu (Cod, CodMenuSelecionar, CodMenuTipo, CodMenuSubTipo, Descricao, PaginaChamar, ToolTipTop, Ativo, Visivel, Ordem, Icone, Imagem, Mosaico) "
                ' The insert's column order differs from the update's, because CodMenuSelecionar
                ' comes second here. The format indexes must follow this column list, not the
                ' update's.
                sql &= String.Format(" VALUES ({0}, {1}, {2}, {3}, '{4}', '{5}', '{6}', {7}, {8}, {9}, '{10}', '{11}', {12}) ", item.Cod, item.CodMenuSelecionar, Enumerados.EnumHelper.RetornaCodDoEnumerado(item.MenuTipo, GetType(Enumerados.MenuTipoEnum.MenuTipo)), SubMenu, item.Descricao, item.PaginaChamar, item.ToolTipTop, IIf(item.Ativo, 1, 0), IIf(item.Visivel, 1, 0), item.Ordem, item.Icone, item.Imagem, IIf(item.Mosaico, 1, 0))
                Scripts.Add(sql)
            Next

            ' This final cleanup has no code filter. It also removes user links to codes of
            ' 1000000 and above when no TAB_Menu row has that code.
            Scripts.Add(" Delete From TAB_UsuariosMenu Where CodMenu not in (Select Cod From TAB_Menu) ")
            Return Scripts
        End Function

        Private Function CarregaMenuTipo() As List(Of Entidades.MenuTipo)
            Dim Menus As New List(Of Entidades.MenuTipo)
            Dim Menu As Entidades.MenuTipo
            Dim infoObjeto As Object
            ' Enum members are public static fields, so this loop visits each member once and
            ' skips the enum's instance value field. Each member must carry a ParametrosAttribute,
            ' because element 0 is read without a check.
            For Each infoAtributo As FieldInfo In GetType(Enumerados.MenuTipoEnum.MenuTipo).GetFields(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.GetField)
                infoObjeto = infoAtributo.GetCustomAttributes(GetType(Enumerados.ParametrosAttribute), True)
                Menu = New Entidades.MenuTipo
                Menu.Cod = CType(infoObjeto(0), Enumerados.ParametrosAttribute).Cod
                Menu.Descricao = CType(infoObjeto(0), Enumerados.ParametrosAttribute).Name
                Menu.Ordem = CType(infoObjeto(0), Enumerados.ParametrosAttribute).Order
                Menu.Icone = CType(infoObjeto(0), Enumerados.ParametrosAttribute).Icon
                Menu.Cor = CType(infoObjeto(0), Enumerados.ParametrosAttribute).Color
                Menus.Add(Menu)
            Next
            Return Menus
        End Function

        Private Function CarregaMenuSubTipo() As List(Of Entidades.MenuSubTipo)
            Dim Menus As New List(Of Entidades.MenuSubTipo)
            Dim Menu As Entidades.MenuSubTipo
            Dim infoObjeto As Object
            For Each infoAtributo As FieldInfo In GetType(Enumerados.MenuSubTipoEnum.MenuSubTipo).GetFields(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.GetField)
                infoObjeto = infoAtributo.GetCustomAttributes(GetType(Enumerados.ParametrosAttribute), True)
                ' Members whose attribute code is 0 are left out. This is why a menu with subtype
                ' code 0 is stored with a null subtype rather than a link to a row.
                If CType(infoObjeto(0), Enumerados.ParametrosAttribute).Cod <> 0 Then
                    Menu = New Entidades.MenuSubTipo
                    Menu.Cod = CType(infoObjeto(0), Enumerados.ParametrosAttribute).Cod
                    Menu.Descricao = CType(infoObjeto(0), Enumerados.ParametrosAttribute).Name
                    Menu.Ordem = CType(infoObjeto(0), Enumerados.ParametrosAttribute).Order
                    Menu.Icone = CType(infoObjeto(0), Enumerados.ParametrosAttribute).Icon
                    Menu.MenuTipo = CType(infoObjeto(0), Enumerados.ParametrosAttribute).TipoMenu
                    Menus.Add(Menu)
                End If
            Next
            Return Menus
        End Function

        ''' <summary>
        ''' The code-defined ERP menus (codes below 1000000), each with its type, subtype and the
        ''' plan modules (AdicionarModulos) that open it. The vendor's menu list is not part of this
        ''' source, so the list holds no menu and the menu batch built from it fails with the
        ''' server's error.
        ''' </summary>
        Private Function CarregaMenu() As List(Of Entidades.Menu)
            ' Each entry added here drives one TAB_Menu upsert. It also keeps its code out of the
            ' deletes at the start of CarregaQuerySQL.
            Dim Menus As New List(Of Entidades.Menu)
            Return Menus
        End Function

        ''' <summary>
        ''' Wraps each list argument in its own ModuloMenus and copies its modules in order. For
        ''' example, two lists of three and one module give two entries holding three and one.
        ''' Passing no list returns an empty list.
        ''' </summary>
        Private Function AdicionarModulos(ParamArray modulos As List(Of Enumerados.ModuloMenuEnum.ModuloMenu)()) As List(Of Entidades.ModuloMenus)
            Dim ModulosMenus As New List(Of Entidades.ModuloMenus)

            For Each item In modulos
                Dim ModulosMenu As New Entidades.ModuloMenus
                For Each item2 In item
                    ModulosMenu.Modulos.Add(item2)
                Next
                ModulosMenus.Add(ModulosMenu)
            Next
            Return ModulosMenus
        End Function

    End Class
End Namespace
