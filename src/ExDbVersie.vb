''' <summary>
''' Exception for a database version mismatch that exposes both the database version found and the
''' library version, which is fixed at 1.
''' </summary>
Public Class ExDbVersie
    Inherits Exception

    Private _versieLibrary As Integer
    ReadOnly Property pVersieLibrary() As Integer
        Get
            Return _versieLibrary
        End Get
    End Property
    Private _versieDatabase As Integer
    ReadOnly Property pVersieDatabase() As Integer
        Get
            Return _versieDatabase
        End Get
    End Property

    Public Sub New(ByVal iVersie As Integer)
        ' For iVersie 3 the message reads "Database versie is 3 en moet zijn 1".
        MyBase.New("Database versie is " & iVersie & " en moet zijn " & 1)
        _versieDatabase = iVersie
        _versieLibrary = 1
    End Sub
End Class
