''' <summary>
''' Exception with a fixed message for a failure to read the basis table.
''' </summary>
Public Class ExBasisNietGevonden
    Inherits Exception

    Public Sub New()
        MyBase.New("Fout bij het uitlezen van tabel basis!")
    End Sub
End Class
