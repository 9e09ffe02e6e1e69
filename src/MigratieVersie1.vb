''' <summary>
''' Migration 1 adds a NOT NULL column to TblGebruiker with default '1' and sets TblBasis.versie to
''' 1.
''' </summary>
Public Class MigratieVersie1
    Inherits MigratieCore
    Implements IMigratieVersie

    Public Sub New()
        MyBase.New(1)
    End Sub

    Public Function up() As String Implements IMigratieVersie.up
        addColumn("TblGebruiker", "feestmuts", New MigratieTypeInt(-1), False, "1")
        Return pQuery
    End Function
End Class
