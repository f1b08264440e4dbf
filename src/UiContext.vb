''' <summary>
''' The main form with the synchronization context of the thread that built it.
''' </summary>
Public Class UiContext

    Public ReadOnly Property Form As Form
    Public ReadOnly Property SynchronizationContext As Threading.SynchronizationContext

    Public Sub New(ByVal form As Form)
        Me.Form = form
        ' WindowsFormsSynchronizationContext is installed when the first control is created, so
        ' it exists once the form's InitializeComponent has run.
        Me.SynchronizationContext = Threading.SynchronizationContext.Current
    End Sub

End Class
