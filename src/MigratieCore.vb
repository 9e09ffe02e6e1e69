''' <summary>
''' Builds a SQL Server migration script as text without running it. Subclasses call the protected
''' table, column and constraint helpers in order, and each helper appends one entry to a shared
''' list. pQuery then joins the entries with "; " and ends with an UPDATE that writes the migration
''' number into TblBasis row 1. Table, column and default values are concatenated into the SQL as
''' given.
''' </summary>
Public Class MigratieCore
    ''' <summary>
    ''' Entries appear in pQuery in the order the helpers were called. An entry may hold two
    ''' statements split by a newline, as changeColumn and removeColumn produce.
    ''' </summary>
    Private _migratieLijst As New ArrayList
    Private _migratieNummer As Integer

    Public Sub New(ByVal iNummer As Integer)
        _migratieNummer = iNummer
    End Sub

    Protected ReadOnly Property pQuery() As String
        Get
            Dim retString As String = ""

            Dim temp As Object
            For Each temp In _migratieLijst
                ' temp is Object, and & turns it into its string form before the separator is
                ' added.
                retString &= temp & "; "
            Next

            ' Example: one addColumn with number 1 gives "ALTER TABLE ...; UPDATE TblBasis SET
            ' versie=1 WHERE id=1;".
            retString &= "UPDATE TblBasis SET versie=" & _migratieNummer & " WHERE id=1;"

            Return retString
        End Get
    End Property

#Region "altering tables"
    Protected Sub addTable(ByVal iTabel As String, Optional ByVal iPKKolom As String = Nothing, _
                            Optional ByVal iPKType As IDataType = Nothing, _
                            Optional ByVal iPKIncrement As Boolean = True)
        Dim retQuery As String = "CREATE TABLE " & iTabel
        retQuery &= Environment.NewLine & "("
        ' The key column is written only when both the name and the type are given. Otherwise
        ' nothing goes between the parentheses.
        If iPKKolom IsNot Nothing AndAlso iPKType IsNot Nothing Then
            retQuery &= Environment.NewLine & iPKKolom
            retQuery &= " " & iPKType.getQuery
            If iPKIncrement = True Then
                ' IDENTITY(1,1) starts at 1 and increments by 1, which matches the native
                ' generator used by the mapped entities.
                retQuery &= " IDENTITY(1,1)"
            End If
            retQuery &= " PRIMARY KEY CLUSTERED"
        End If

        retQuery &= Environment.NewLine & ")"

        _migratieLijst.Add(retQuery)
    End Sub

    Protected Sub removeTable(ByVal iTabel As String)
        Dim retQuery As String = "DROP TABLE " & iTabel

        _migratieLijst.Add(retQuery)
    End Sub
#End Region

#Region "altering columns"
    Protected Sub addColumn(ByVal iTabel As String, ByVal iKolom As String, ByVal iType As IDataType, _
                            Optional ByVal iNullable As Boolean = True, Optional ByVal iDefault As String = Nothing)
        Dim retQuery As String = "ALTER TABLE " & iTabel
        retQuery &= " ADD " & iKolom
        retQuery &= " " & iType.getQuery

        If iNullable Then : retQuery &= " NULL"
        Else : retQuery &= " NOT NULL"
        End If

        If iDefault IsNot Nothing Then
            ' The constraint name DF_<table>_<column> is what removeColumn looks up. The default
            ' is always quoted, so addColumn(..., "1") emits DEFAULT '1' even for an integer
            ' column.
            retQuery &= " CONSTRAINT DF_" & iTabel & "_" & iKolom & " DEFAULT '" & iDefault & "'"
        End If

        _migratieLijst.Add(retQuery)
    End Sub

    Protected Sub changeColumn(ByVal iTabel As String, ByVal iKolom As String, ByVal iType As IDataType, _
                            Optional ByVal iNullable As Boolean = True, Optional ByVal iDefault As String = Nothing)
        Dim retQuery As String = "ALTER TABLE " & iTabel
        retQuery &= " ALTER COLUMN " & iKolom
        retQuery &= " " & iType.getQuery

        If iNullable Then : retQuery &= " NULL"
        Else : retQuery &= " NOT NULL"
        End If

        ' ALTER COLUMN neemt geen default aan; die krijgt een eigen ADD CONSTRAINT
        If iDefault IsNot Nothing Then
            ' The default becomes a second statement on its own line in the same entry and names
            ' the column with FOR.
            retQuery &= Environment.NewLine & "ALTER TABLE " & iTabel & " ADD CONSTRAINT DF_" & iTabel & "_" & iKolom & " DEFAULT '" & iDefault & "' FOR " & iKolom
        End If

        _migratieLijst.Add(retQuery)
    End Sub

    Protected Sub removeColumn(ByVal iTabel As String, ByVal iKolom As String)
        Dim retQuery As String = ""
        ' In T-SQL the IF governs only the next statement, so the constraint drop is conditional
        ' while DROP COLUMN always runs. SQL Server refuses to drop a column that still has a
        ' default constraint.
        retQuery &= "IF EXISTS (SELECT 1 FROM sys.objects WHERE name='DF_" & iTabel & "_" & iKolom & "')"
        retQuery &= Environment.NewLine & "ALTER TABLE " & iTabel & " DROP DF_" & iTabel & "_" & iKolom & ""

        retQuery &= Environment.NewLine & "ALTER TABLE " & iTabel & " DROP COLUMN " & iKolom
        _migratieLijst.Add(retQuery)
    End Sub
#End Region

#Region "altering constraints"
    Protected Sub addForeignKey(ByVal iATabel As String, ByVal iAKolom As String, ByVal iBTabel As String, ByVal iBKolom As String)
        ' ALTER TABLE table1 ADD CONSTRAINT DF_table1_TblAflevermomentOfficieel FOREIGN KEY (TblAflevermomentOfficieelId) REFERENCES TblAflevermomentOfficieel(Id)

        Dim retQuery As String = "ALTER TABLE " & iATabel
        ' This uses the same DF_<table>_<column> name as column defaults, so removeColumn on this
        ' column finds and drops this foreign key before the column.
        retQuery &= " ADD CONSTRAINT DF_" & iATabel & "_" & iAKolom
        retQuery &= " FOREIGN KEY (" & iAKolom & ")"
        retQuery &= " REFERENCES " & iBTabel & "(" & iBKolom & ")"

        _migratieLijst.Add(retQuery)
    End Sub
#End Region
End Class
