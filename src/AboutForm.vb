''' <summary>
''' Empty class body; the window defines no members or behaviour of its own.
''' </summary>
Public Class AboutForm

End Class
