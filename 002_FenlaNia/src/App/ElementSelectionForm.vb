' Gives this partial form a constructor that runs InitializeComponent.
Imports FenlaNia
Namespace Global.App
Partial Friend Class ElementSelectionForm

    ''' <summary>
    ''' The debugger steps over this constructor by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
