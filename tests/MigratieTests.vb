''' <summary>
''' Checks that the MigratieCore building blocks and the column types produce the expected SQL
''' Server text. MigratieProef calls each building block once, in a fixed order, and the pQuery text
''' it builds up is compared as a whole in the first test. The second test checks single type
''' strings and the complete up script of MigratieVersie1. In the expected strings, each statement
''' ends with "; " and the script closes with an update of the version in TblBasis.
''' </summary>
Public Class MigratieTests

    ''' <summary>
    ''' Kleine migratie die elke bouwsteen van MigratieCore aanroept.
    ''' </summary>
    Private Class MigratieProef
        Inherits MigratieCore
        Public Sub New()
            ' The 7 passed to the base constructor comes back as versie=7 in the UPDATE that ends
            ' the expected script.
            MyBase.New(7)
        End Sub
        ''' <summary>
        ''' The calls append to pQuery, so their order fixes the order of the expected SQL.
        ''' </summary>
        Public Function script() As String
            addTable("TblA", "Id", New MigratieTypeInt())
            addTable("TblB", "Id", New MigratieTypeInt(), False)
            addTable("TblC")
            removeTable("TblD")
            addColumn("TblA", "Naam", New MigratieTypeNVarchar(50), False, "x")
            changeColumn("TblA", "Naam", New MigratieTypeNVarchar())
            changeColumn("TblA", "Naam", New MigratieTypeNVarchar(), False, "y")
            removeColumn("TblA", "Naam")
            addForeignKey("TblA", "BId", "TblB", "Id")
            Return pQuery
        End Function
    End Class

    <Fact>
    Sub BouwstenenGevenHunSql()
        Dim n As String = Environment.NewLine
        ' By these strings, addTable adds IDENTITY unless its fourth argument is False, and
        ' NVarchar without a length becomes NVARCHAR(255). Defaults are named DF_table_column.
        ' changeColumn with False and a default adds a separate default constraint, and
        ' removeColumn first drops that default if it exists.
        Assert.Equal(
            "CREATE TABLE TblA" & n & "(" & n & "Id INT IDENTITY(1,1) PRIMARY KEY CLUSTERED" & n & "); " &
            "CREATE TABLE TblB" & n & "(" & n & "Id INT PRIMARY KEY CLUSTERED" & n & "); " &
            "CREATE TABLE TblC" & n & "(" & n & "); " &
            "DROP TABLE TblD; " &
            "ALTER TABLE TblA ADD Naam NVARCHAR(50) NOT NULL CONSTRAINT DF_TblA_Naam DEFAULT 'x'; " &
            "ALTER TABLE TblA ALTER COLUMN Naam NVARCHAR(255) NULL; " &
            "ALTER TABLE TblA ALTER COLUMN Naam NVARCHAR(255) NOT NULL" & n & "ALTER TABLE TblA ADD CONSTRAINT DF_TblA_Naam DEFAULT 'y' FOR Naam; " &
            "IF EXISTS (SELECT 1 FROM sys.objects WHERE name='DF_TblA_Naam')" & n & "ALTER TABLE TblA DROP DF_TblA_Naam" & n & "ALTER TABLE TblA DROP COLUMN Naam; " &
            "ALTER TABLE TblA ADD CONSTRAINT DF_TblA_BId FOREIGN KEY (BId) REFERENCES TblB(Id); " &
            "UPDATE TblBasis SET versie=7 WHERE id=1;",
            New MigratieProef().script())
    End Sub

    <Fact>
    Sub TypenEnVersie1()
        ' A length of -1 leaves the type bare, while 4 yields INT(4).
        Assert.Equal("INT", New MigratieTypeInt(-1).getQuery())
        Assert.Equal("INT(4)", New MigratieTypeInt(4).getQuery())
        Assert.Equal("NVARCHAR(10)", New MigratieTypeNVarchar(10).getQuery())
        Assert.Equal("ALTER TABLE TblGebruiker ADD feestmuts INT NOT NULL CONSTRAINT DF_TblGebruiker_feestmuts DEFAULT '1'; UPDATE TblBasis SET versie=1 WHERE id=1;",
                     New MigratieVersie1().up())
    End Sub

End Class
