''' <summary>
''' Program-wide forms. formMain is set in WinTail_Load. formFind is one find dialog, kept for
''' the program's life so that it keeps the last search text.
''' </summary>
Module Globals
    Public formMain As WinTail
    Public formFind As New frmFind
End Module
