' Builds the T-SQL that installs a stored procedure named DropColumn. The procedure removes a
' column from a table together with the default constraint, foreign key and plain indexes that
' depend on it. RetornaProcedure returns two separate scripts: one drops any existing procedure,
' and one creates the new one. The caller is expected to run them in list order. Inside the
' procedure, every DROP command is first built as text and then run inside one transaction.
Namespace Scripts_ERP.Desativado
Class SQLsProcedures

    ''' <summary>
    ''' Returns exactly two scripts. They must be sent as separate batches, in order, because SQL
    ''' Server requires CREATE PROCEDURE to be the first statement of its batch.
    ''' </summary>
    Public Function RetornaProcedure() As List(Of String)

        Dim tabelaProcedure As New List(Of String)
        Dim tempString As String


        'Procedure para Remover Coluna e também todas as restrições
        tempString = " IF(EXISTS (SELECT name, create_date, modify_date FROM sys.procedures WHERE name = 'DropColumn')) "
        tempString = tempString & " 	DROP PROCEDURE DropColumn "
        ' Dropping an existing procedure first lets the CREATE below succeed when the script is
        ' run again.
        tabelaProcedure.Add(tempString)

        tempString = " CREATE PROCEDURE [dbo].[DropColumn] "
        tempString = tempString & "     @schema_name NVARCHAR(256), "
        tempString = tempString & "     @table_name NVARCHAR(256), "
        tempString = tempString & "     @col_name NVARCHAR(256) "
        tempString = tempString & "     AS "
        ' Each command variable stays NULL when its lookup query matches no row, for example when
        ' the column has no default constraint.
        tempString = tempString & "     DECLARE @CommandRestrict NVARCHAR(max) "
        tempString = tempString & "  	 DECLARE @CommandForeignKey NVARCHAR(max) "
        tempString = tempString & "     DECLARE @CommandCol NVARCHAR(max) "
        tempString = tempString & "     DECLARE @CommandIndex NVARCHAR(max) "

        'Restrição - Valor Padrão
        tempString = tempString & "         SELECT @CommandRestrict = 'ALTER TABLE [' + @schema_name + '].[' + @table_name + '] DROP CONSTRAINT ' + d.name "
        tempString = tempString & "         FROM sys.tables t "
        tempString = tempString & "         JOIN sys.default_constraints d ON d.parent_object_id = t.object_id "
        tempString = tempString & "         JOIN sys.schemas s ON s.schema_id = t.schema_id "
        tempString = tempString & "         JOIN sys.columns c ON c.object_id = t.object_id AND c.column_id = d.parent_column_id"
        tempString = tempString & "         WHERE t.name = @table_name "
        tempString = tempString & "         AND s.name = @schema_name "
        tempString = tempString & "         AND c.name = @col_name; "

        'Excluir Chave Estrangeira
        tempString = tempString & "  		 SELECT @CommandForeignKey = 'ALTER TABLE [' + @schema_name + '].[' + @table_name + '] DROP CONSTRAINT ' + f.name "
        tempString = tempString & "         FROM sys.tables t "
        tempString = tempString & "         JOIN sys.foreign_keys f ON f.parent_object_id = t.object_id "
        tempString = tempString & " 		 JOIN sys.foreign_key_columns fkc ON fkc.constraint_object_id = f.object_id "
        tempString = tempString & "         JOIN sys.schemas s ON s.schema_id = t.schema_id "
        tempString = tempString & "         JOIN sys.columns c ON fkc.parent_column_id = c.column_id AND fkc.parent_object_id = c.object_id "
        tempString = tempString & "         WHERE t.name = @table_name "
        tempString = tempString & "         AND s.name = @schema_name "
        tempString = tempString & "         AND c.name = @col_name; "

        'Indice
        tempString = tempString & "         SELECT @CommandIndex = ISNULL(@CommandIndex + '; ', '') + 'DROP INDEX ' + ind.Name + ' ON [' + @schema_name + '].[' + @table_name + ']'"
        ' ISNULL starts the accumulation at an empty string and then joins every matching index
        ' with '; '. For example, indexes IX_A and IX_B on dbo.T give 'DROP INDEX IX_A ON
        ' [dbo].[T]; DROP INDEX IX_B ON [dbo].[T]'.
        tempString = tempString & "         FROM sys.indexes ind"
        tempString = tempString & "         JOIN sys.index_columns ic ON ind.object_id = ic.object_id AND ind.index_id = ic.index_id"
        tempString = tempString & "         JOIN sys.columns col ON ic.object_id = col.object_id AND ic.column_id = col.column_id"
        tempString = tempString & "         JOIN sys.tables t ON ind.object_id = t.object_id"
        tempString = tempString & "         JOIN sys.schemas s ON s.schema_id = t.schema_id"
        ' Primary key and unique indexes are filtered out, so only ordinary indexes on the column
        ' are dropped here.
        tempString = tempString & "         WHERE ind.is_primary_key = 0"
        tempString = tempString & "         AND ind.is_unique = 0"
        tempString = tempString & "         AND ind.is_unique_constraint = 0"
        tempString = tempString & "         AND t.is_ms_shipped = 0"
        tempString = tempString & "         AND s.name = @schema_name"
        tempString = tempString & "         AND t.name = @table_name"
        tempString = tempString & "         AND col.name = @col_name"

        'Coluna
        tempString = tempString & "         SELECT @CommandCol = 'ALTER TABLE [' + @schema_name + '].[' + @table_name + '] DROP COLUMN ' + @col_name; "

        'Bloco de Excesão
        tempString = tempString & "         BEGIN TRY "
        ' The default constraint, the foreign key and the indexes are dropped before the column
        ' because SQL Server refuses to drop a column that they still reference. Running all four
        ' in one transaction means a failure at any step leaves the table unchanged.
        tempString = tempString & "			BEGIN TRANSACTION "
        tempString = tempString & "				EXECUTE (@CommandRestrict) "
        tempString = tempString & " 				EXECUTE (@CommandForeignKey) "
        tempString = tempString & "                EXECUTE (@CommandIndex) "
        tempString = tempString & "				EXECUTE(@CommandCol) "
        tempString = tempString & "				COMMIT TRAN "
        tempString = tempString & "			END TRY "
        tempString = tempString & "         BEGIN CATCH "
        ' The rollback undoes any drops that already succeeded. The re-raised severity 16 error
        ' names only the qualified column, such as 'ERRO AO EXCLUIR COLUNA dbo.Clientes.Email',
        ' and not the underlying SQL error.
        tempString = tempString & "			ROLLBACK TRAN "
        tempString = tempString & " 		    DECLARE @Erro NVARCHAR(max) "
        tempString = tempString & " 		    SELECT @Erro = 'ERRO AO EXCLUIR COLUNA ' + @schema_name + '.' + @table_name + '.' + @col_name; "
        tempString = tempString & " 		    RAISERROR(@Erro, 16, 1); "
        tempString = tempString & "         END CATCH; "


        tabelaProcedure.Add(tempString)


        Return tabelaProcedure

    End Function

End Class
End Namespace
