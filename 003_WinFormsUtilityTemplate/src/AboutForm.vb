''' <summary>
''' An About dialog built on AboutBox that adds only designer-made components.
''' </summary>
Public Class AboutForm
    Inherits AboutBase.AboutBox

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

End Class
