' Stand-in for the native Windows skin engine that Form1_Load attaches (a renderer that can't be
' had here). It draws nothing: the form keeps the platform's own look.
Module skin
    Public Function AttachEx(skinFile As String, password As String) As Boolean
        Return True
    End Function
End Module
